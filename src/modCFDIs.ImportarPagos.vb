' Copies CFDI records between the per-fiscal-year Access (Jet) database files and builds the
' stored breakdown of a payment CFDI. Two of the functions move rows from other years' files into
' a target year's CFDIs table, skipping any UUID already present. The third writes a payment's XML
' to a temporary file and hands it to pfrCFDI_DatosXML_DatosPagos. It then stores one CFDIs_Pagos
' row per paid document and returns totals through its ByRef parameters. The functions share the
' module-level cnnCFDIs connection and the AP_Ejercicio and AP_Ubicacion values; pfrCFDI_PagoDatos
' uses cnnCFDIs as it finds it, while pfrCFDI_GuardarXML_ImportarTodos opens it through
' pfrCFDI_Abrir when it is closed.
Imports System.Data.OleDb
Imports System.IO

Partial Module modCFDIs

    ''' <summary>
    ''' Copies one CFDI row into the database file of fiscal year lEjercicio unless that file
    ''' already holds its UUID. Returns True only when the year's file does not exist; exceptions
    ''' inside the Try are discarded and the result is then False.
    ''' </summary>
    Public Function pfrCFDI_GuardarXML_PasarEjercicio(lEjercicio As Long, rowCFDI_Org As DataRow) As Boolean
        'Guarda el UUID del CFDI del XML cargado, en el ejercicio y periodo indicados

        Dim sPer As String = ""
        Dim sArchivos As String = ""
        ' sArchivos is used afterwards as the path of the year's database file; if no such file
        ' exists, nothing is copied.
        pfrSEM_Ejercicio_Archivos(lEjercicio, sPer, sArchivos)
        If My.Computer.FileSystem.FileExists(sArchivos) = False Then Return True

        'Abrir archivo
        Dim cnnAccessContXML As New System.Data.OleDb.OleDbConnection
        Try
            'Hacerle Escritura
            If (GetAttr(sArchivos) And FileAttribute.ReadOnly) <> 0 Then SetAttr(sArchivos, vbNormal)

            cnnAccessContXML = Nothing
            cnnAccessContXML = New System.Data.OleDb.OleDbConnection()

            ' Jet 4.0 connection string with the System.MDW workgroup file and the database
            ' password; the same pattern is built per file in pfrCFDI_GuardarXML_ImportarTodos.
            Dim cnn As String = "Provider=Microsoft.Jet.OLEDB.4.0;"
            cnn &= "Data Source=" & sArchivos & ";"
            cnn &= "Persist Security Info=False;"
            cnn &= "Jet OLEDB:System database=System.MDW;"
            cnn &= "Jet OLEDB:Database Password=" & "<DB_PASSWORD>"
            cnnAccessContXML.ConnectionString = cnn
            cnnAccessContXML.Open()

            cnn = "SELECT CFDIs.* " &
                    "FROM CFDIs " &
                    "WHERE (CFDIs.UUID_CFDI = ?)"
            ' OleDb binds "?" placeholders by position, so the parameter name added below is not
            ' used for matching.
            Dim ad As New OleDb.OleDbDataAdapter(cnn, cnnAccessContXML)
            ad.SelectCommand.Parameters.AddWithValue("@UUID_CFDI", rowCFDI_Org("UUID_CFDI").ToString())
            ' AddWithKey loads the table's key and column schema, so the empty table still
            ' supports NewRow and the command builder can derive the INSERT.
            ad.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Dim Ds As New DataSet
            ad.Fill(Ds, "CFDIs")

            ' An existing UUID means the row is left as it is; the text put in cnn is not read
            ' again.
            If Ds.Tables("CFDIs").Rows.Count > 0 Then
                'El CFDI ya existe
                cnn = "CFDI ya existe"
            Else
                Dim Dr As DataRow = Ds.Tables("CFDIs").NewRow
                ' The command builder only has to exist, attached to ad, before Update so that
                ' Update has an InsertCommand for the Added row.
                Dim cb As New OleDb.OleDbCommandBuilder(ad)

                Dr = Ds.Tables("CFDIs").NewRow
                Dr.BeginEdit()
                Dr("Tipo_CFDI") = rowCFDI_Org("Tipo_CFDI")
                Dr("UUID_CFDI") = rowCFDI_Org("UUID_CFDI")
                Dr("RFC_Emisor") = rowCFDI_Org("RFC_Emisor")
                Dr("Emisor") = rowCFDI_Org("Emisor")
                Dr("RFC_Receptor") = rowCFDI_Org("RFC_Receptor")
                Dr("Receptor") = rowCFDI_Org("Receptor")
                Dr("MontoTotal") = rowCFDI_Org("MontoTotal")
                Dr("Moneda") = rowCFDI_Org("Moneda")
                Dr("TipCamb") = rowCFDI_Org("TipCamb")
                Dr("FechaCertificacion") = rowCFDI_Org("FechaCertificacion")
                Dr("Trasladados") = rowCFDI_Org("Trasladados")
                Dr("Retenciones") = rowCFDI_Org("Retenciones")
                Dr("XML") = rowCFDI_Org("XML")
                Dr("Cancelado") = rowCFDI_Org("Cancelado")
                Dr("Estado") = rowCFDI_Org("Cancelado")
                ' The copy always starts as not duplicated, whatever the source row says.
                Dr("Duplicado") = False
                Dr.EndEdit()
                Ds.Tables("CFDIs").Rows.Add(Dr)

                ' Update sends the single Added row as an INSERT; AcceptChanges then marks it
                ' Unchanged.
                ad.Update(Ds, "CFDIs")
                Ds.AcceptChanges()
            End If

            ad.Dispose()
            Ds.Dispose()
        Catch ex As Exception
        End Try
        ' Runs after the Try, so the connection is closed on success and after a swallowed
        ' exception alike.
        If cnnAccessContXML IsNot Nothing AndAlso cnnAccessContXML.State <> ConnectionState.Closed Then cnnAccessContXML.Close()
        cnnAccessContXML = Nothing


        Return False
    End Function

    ''' <summary>
    ''' Imports into the current year's database (cnnCFDIs) every CFDI certified within AP_Ejercicio
    ''' that other years' files hold and the current one lacks. Returns True only when cnnCFDIs
    ''' cannot be opened; a failing file sets bError and the loop moves on to the next file.
    ''' </summary>
    Public Function pfrCFDI_GuardarXML_ImportarTodos() As Boolean
        Dim bError As Boolean = False

        'Abrir archivos
        Dim l_Per() As Long = New Long(0) {}
        Dim fechaCorte_Per() As String = New String(0) {}
        ' pfrSEM_Ejercicios_Archivos fills these in parallel: the same index gives a year, its
        ' cut-off and its file path.
        Dim sArchivos_Per() As String = New String(0) {}
        pfrSEM_Ejercicios_Archivos(l_Per, fechaCorte_Per, sArchivos_Per)

        'Jalar todos los archivos de regimenes anteriores para importar los CFDIs
        Dim lEjercicio As Long = AP_Ejercicio
        Dim sFecha_Per As String = ""
        ' sFecha_Per ends up as the current year's file path, used to open cnnCFDIs and to skip
        ' that file in the loop.
        pfrSEM_Ejercicio_Archivos(lEjercicio, fechaCorte_Per(0), sFecha_Per)

        'Depués de consultar, abrir la conexión de cualquier modo
        If cnnCFDIs Is Nothing OrElse cnnCFDIs.State = ConnectionState.Closed Then pfrCFDI_Abrir(sFecha_Per, False)

        'Importar CFDIs -----------------------------------------------------------------------------------
        Dim cnnAccessContXML As OleDbConnection
        Dim sbCnn As System.Text.StringBuilder

        ' Without an open current-year connection there is nowhere to import to.
        If cnnCFDIs Is Nothing OrElse cnnCFDIs.State = ConnectionState.Closed Then
            pfrCFDI_GuardarXML_ImportarTodos = True
            Exit Function
        End If

        'Buscar los CFDIs de este ejercicio
        Dim cnn As String = String.Format("SELECT CFDIs.* " _
            & "FROM CFDIs " _
            & "WHERE (CFDIs.FechaCertificacion >= {0} AND CFDIs.FechaCertificacion < {1})", pffFecha_Busq(New Date(CInt(AP_Ejercicio), 1, 1), False), pffFecha_Busq(New Date(CInt(AP_Ejercicio), 12, 31).AddDays(1), False))
        ' The range runs from January 1 of AP_Ejercicio up to, but not including, January 1 of the
        ' next year, so rows from any time on December 31 are still included. The same query text
        ' is reused against every other file.
        Dim ad As New OleDb.OleDbDataAdapter(cnn, cnnCFDIs)
        ad.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim Ds As New DataSet
        ' Ds serves both as the duplicate lookup and as the insert target. Rows added in the loop
        ' join it, so a UUID found in two older files is inserted only once.
        ad.Fill(Ds, "CFDIs")

        For cPer As Long = 0 To sArchivos_Per.Length - 1
            ' Skips the current year and entries with no file path.
            If l_Per(cPer) = AP_Ejercicio Then Continue For
            If sArchivos_Per(cPer) = "" Then Continue For

            Dim sArchivo As String = sArchivos_Per(cPer)
            ' Also skips by path, in case the current file appears under another year.
            If sArchivo = sFecha_Per Then Continue For 'No importarse a sí mismo

            'Abrir archivo
            cnnAccessContXML = New System.Data.OleDb.OleDbConnection
            ' Each file has its own Try, so one unreadable file does not stop the others from
            ' being imported.
            Try
                'Hacerle Escritura
                If (GetAttr(sArchivos_Per(cPer)) And FileAttribute.ReadOnly) <> 0 Then SetAttr(sArchivos_Per(cPer), vbNormal)

                cnnAccessContXML = Nothing
                cnnAccessContXML = New System.Data.OleDb.OleDbConnection()

                sbCnn = New System.Text.StringBuilder
                sbCnn.AppendFormat("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};", sArchivos_Per(cPer))
                sbCnn.AppendFormat("Persist Security Info=False;Jet OLEDB:System database=System.MDW;Jet OLEDB:Database Password={0}", "<DB_PASSWORD>")
                cnnAccessContXML.ConnectionString = sbCnn.ToString
                cnnAccessContXML.Open()

                'Traerse todos los CFDIs
                Dim adForeign As New OleDb.OleDbDataAdapter(cnn, cnnAccessContXML)
                adForeign.MissingSchemaAction = MissingSchemaAction.AddWithKey
                Dim dsForeign As New DataSet
                ' Because cnn carries the current year's date range, only foreign rows certified
                ' within AP_Ejercicio are brought over.
                adForeign.Fill(dsForeign, "CFDIs")

                Dim adequateRows As DataRow()
                For Each dForeignRow In dsForeign.Tables("CFDIs").Rows
                    sbCnn.Clear()
                    sbCnn.AppendFormat("UUID_CFDI = '{0}'", dForeignRow("UUID_CFDI"))
                    ' Looks up the foreign UUID among the current-year rows, including those
                    ' inserted earlier in this same run.
                    adequateRows = Ds.Tables("CFDIs").Select(sbCnn.ToString)

                    If adequateRows Is Nothing OrElse adequateRows.Length = 0 Then
                        Dim dr As DataRow = Ds.Tables("CFDIs").NewRow
                        ' Builder on ad, the current-year adapter, so the INSERT goes to cnnCFDIs
                        ' and not to the foreign file.
                        Dim cb As New OleDb.OleDbCommandBuilder(ad)

                        dr = Ds.Tables("CFDIs").NewRow
                        dr.BeginEdit()
                        dr("Tipo_CFDI") = dForeignRow("Tipo_CFDI")
                        dr("UUID_CFDI") = dForeignRow("UUID_CFDI")
                        dr("RFC_Emisor") = dForeignRow("RFC_Emisor")
                        dr("Emisor") = dForeignRow("Emisor")
                        dr("RFC_Receptor") = dForeignRow("RFC_Receptor")
                        dr("Receptor") = dForeignRow("Receptor")
                        dr("MontoTotal") = dForeignRow("MontoTotal")
                        dr("Moneda") = dForeignRow("Moneda")
                        dr("TipCamb") = dForeignRow("TipCamb")
                        dr("FechaCertificacion") = dForeignRow("FechaCertificacion")
                        dr("Trasladados") = dForeignRow("Trasladados")
                        dr("Retenciones") = dForeignRow("Retenciones")
                        dr("XML") = dForeignRow("XML")
                        dr("Cancelado") = dForeignRow("Cancelado")
                        dr("Estado") = dForeignRow("Cancelado")
                        dr("Duplicado") = False
                        dr.EndEdit()
                        Ds.Tables("CFDIs").Rows.Add(dr)

                        ' Each new row is written at once, so rows inserted before a later
                        ' exception stay in the current database.
                        ad.Update(Ds, "CFDIs")
                        Ds.AcceptChanges()
                    End If
                Next

                adForeign.Dispose()
                dsForeign.Dispose()

                adForeign = Nothing
                dsForeign = Nothing
            Catch ex As Exception
                bError = True
            End Try
            ' Closes the foreign file whether or not its import raised an exception.
            If cnnAccessContXML IsNot Nothing AndAlso cnnAccessContXML.State <> ConnectionState.Closed Then cnnAccessContXML.Close()
            cnnAccessContXML = Nothing
        Next

        ' The configuration entry is written only when no file raised an exception during the
        ' loop.
        If Not bError Then pfrEM_Config_Guardar("CFDI_Imp", "Imp")

        Return False
    End Function

    ''' <summary>
    ''' Builds the stored data for payment CFDI IdXML. It makes sure a CFDIs_Pago row exists, parses
    ''' sXML, writes one CFDIs_Pagos row per paid document with its taxes scaled to the amount paid,
    ''' and returns the totals ByRef. Returns True when no CFDIs_Pago row can be read or when the
    ''' parser returns True.
    ''' </summary>
    Public Function pfrCFDI_PagoDatos(ByVal IdXML As Long, ByVal sUUID As String, ByVal sXML As String, ByRef dMontoPago As Double, _
        ByRef sMoneda As String, ByRef dTipoCambio As Double, ByRef sTrasladados As String, ByRef sRetenciones As String, _
        ByRef aCFDIsPagados() As String) As Boolean

        Dim adXML As OleDb.OleDbDataAdapter
        Dim dsXML As DataSet
        ' IdXML is numeric, so it is formatted straight into the query text.
        Dim sCnn As String = String.Format("SELECT CFDIs_Pago.* FROM CFDIs_Pago WHERE (CFDIs_Pago.IdXML = {0})", IdXML)

        adXML = New OleDb.OleDbDataAdapter(sCnn, cnnCFDIs)
        adXML.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsXML = New DataSet
        adXML.Fill(dsXML, "CFDIs_Pago")

        Dim drX As DataRow

        ' A missing header row is created with placeholder values ("XXX" currency, rate 1) and
        ' then read back through a fresh adapter and dataset, so drX below comes from a fresh
        ' read.
        If dsXML.Tables("CFDIs_Pago").Rows.Count = 0 Then
            Dim cbNuevo As New OleDb.OleDbCommandBuilder(adXML)

            drX = dsXML.Tables("CFDIs_Pago").NewRow
            drX.BeginEdit()
            drX.Item("IdXML") = IdXML
            drX.Item("MontoPago") = 0
            drX.Item("Moneda") = "XXX"
            drX.Item("TipCamb") = 1
            drX.Item("Trasladados") = ""
            drX.Item("Retenciones") = ""
            drX.EndEdit()
            dsXML.Tables("CFDIs_Pago").Rows.Add(drX)

            adXML.Update(dsXML, "CFDIs_Pago")
            dsXML.AcceptChanges()
            dsXML.Dispose()
            adXML.Dispose()
            adXML = New OleDb.OleDbDataAdapter(sCnn, cnnCFDIs)
            adXML.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsXML = New DataSet
            adXML.Fill(dsXML, "CFDIs_Pago")
        End If
        If dsXML.Tables("CFDIs_Pago").Rows.Count = 0 Then
            dsXML.Dispose()
            adXML.Dispose()
            dsXML = Nothing
            adXML = Nothing
            Return True
        End If

        ' Only the first CFDIs_Pago row for IdXML is used.
        drX = dsXML.Tables("CFDIs_Pago").Rows(0)

        'Obtener los CFDIs a los que se les aplicó el pago
        Dim sAppDataLocal As String = Path.Combine(AP_Ubicacion, "Temp\")
        ' The XML is parsed from a file, so the Temp folder under AP_Ubicacion must exist first.
        pfwPath_DirVerif(sAppDataLocal)
        Dim sFile As String = Path.Combine(sAppDataLocal, sUUID & ".xml")

        Dim sFileB As String = sFile
        Dim archivoCont As Integer = 0
        ' If the UUID-named file cannot be deleted, alternative names with "_" and a counter are
        ' tried. The counter runs from 0 to 100, and after 101 attempts the last name is used
        ' anyway.
        If My.Computer.FileSystem.FileExists(sFile) Then pfw_Archivo_Eliminar(sFile)
        While My.Computer.FileSystem.FileExists(sFile)
            sFile = pfw_Archivo_ExtCambia(sFileB, "_" & Format(archivoCont, "0"))
            archivoCont += 1
            If archivoCont > 100 Then Exit While
        End While

        sFileB = sXML
        pfw_Archivo_Eliminar(sFile)
        ' Encoding.UTF8 writes a byte-order mark at the start of the file.
        File.WriteAllText(sFile, sFileB, System.Text.Encoding.UTF8)

        'Obtener datos generales
        Dim aDatosX(-1) As String
        ' The parser fills aCFDIsPagados as a flat array with five slots per paid document. These
        ' are an id, the document UUID, the amount paid, the currency and the exchange rate (see
        ' the row filled at 411).
        ReDim aCFDIsPagados(-1)
        ' A True result from the parser ends here; the CFDIs_Pago row keeps its earlier values.
        If pfrCFDI_DatosXML_DatosPagos(sFile, aDatosX, aCFDIsPagados) Then
            dsXML.Dispose()
            adXML.Dispose()
            dsXML = Nothing
            adXML = Nothing
            Return True
        End If
        dMontoPago = 0
        ' Index 1 of aDatosX holds the payment's currency and index 2 its exchange rate; index 0
        ' is not read here.
        sMoneda = aDatosX(1)
        dTipoCambio = CVDoble(aDatosX(2))
        sTrasladados = ""
        sRetenciones = ""
        ' aTras holds, per distinct tax, its key ("tax|rate" with six decimals), the tax, the rate
        ' as written and the running amount. aRet holds the tax and its amount. ReDim Preserve can
        ' only grow the last dimension, so entries are columns; -1 counters mean empty.
        Dim aTras(3, 0) As String
        Dim iTras As Integer = -1
        Dim aRet(1, 0) As String
        Dim iRet As Integer = -1

        Dim cb As New OleDb.OleDbCommandBuilder(adXML)

        ' The header row stores MontoPago 0 and empty tax strings; the sums computed below only
        ' leave through the ByRef parameters.
        drX.BeginEdit()
        drX.Item("MontoPago") = dMontoPago
        drX.Item("Moneda") = sMoneda
        drX.Item("TipCamb") = dTipoCambio
        drX.Item("Trasladados") = ""
        drX.Item("Retenciones") = ""
        drX.EndEdit()

        adXML.Update(dsXML, "CFDIs_Pago")
        dsXML.AcceptChanges()
        dsXML.Dispose()
        adXML.Dispose()

        ' Counts how often each paid UUID has appeared so far. A document paid twice in one
        ' payment maps its first occurrence to iNumPago 0 and its second to 1, matching existing
        ' CFDIs_Pagos rows in that order.
        Dim dictNumPagos As New Dictionary(Of String, Integer)()
        sCnn = String.Format("SELECT CFDIs_Pagos.* FROM CFDIs_Pagos WHERE (CFDIs_Pagos.IdXML_Pago = {0})", IdXML)
        Dim adXMLs As OleDb.OleDbDataAdapter
        Dim dsXMLs As DataSet
        adXMLs = New OleDb.OleDbDataAdapter(sCnn, cnnCFDIs)
        adXMLs.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsXMLs = New DataSet
        ' All existing CFDIs_Pagos rows of this payment are loaded once and then reused or
        ' extended by the loop.
        adXMLs.Fill(dsXMLs, "CFDIs_Pagos")
        ' Steps over the flat array five slots at a time, one paid document per step.
        For I3 As Integer = 0 To UBound(aCFDIsPagados) Step 5
            If aCFDIsPagados(I3 + 1) Is Nothing Then Continue For
            sCnn = "SELECT CFDIs.* FROM CFDIs WHERE (CFDIs.UUID_CFDI = ?)"
            adXML = New OleDb.OleDbDataAdapter(sCnn, cnnCFDIs)
            adXML.SelectCommand.Parameters.AddWithValue("@UUID_CFDI", aCFDIsPagados(I3 + 1))
            adXML.MissingSchemaAction = MissingSchemaAction.AddWithKey
            dsXML = New DataSet
            adXML.Fill(dsXML, "CFDIs")

            Dim sTrasladadosA As String = ""
            Dim sRetencionesA As String = ""
            Dim dTipoCambioA As Double = 1
            ' When the paid document is known, its IdXML replaces slot I3 and its stored tax
            ' strings are used. Otherwise the taxes become "-" and the factor stays 1.
            If dsXML.Tables("CFDIs").Rows.Count > 0 Then
                drX = dsXML.Tables("CFDIs").Rows(0)
                aCFDIsPagados(I3) = CStr(drX.Item("IdXML"))

                sTrasladadosA = CStr(drX.Item("Trasladados"))
                ' The next line divides the amount paid by the document's MontoTotal: paying 500
                ' of a 1000 total gives 0.5, so each of its taxes is scaled to half.
                sRetencionesA = CStr(drX.Item("Retenciones"))
                'Tipo de Cambio
                dTipoCambioA = CDbl(aCFDIsPagados(I3 + 2) / drX.Item("MontoTotal")) 'dar prioridad al tipo de cambio de pago.
            End If
            dsXML.Dispose()
            adXML.Dispose()

            ' "-" marks a document with no transferred taxes, both in the stored row and for the
            ' checks below.
            If sTrasladadosA = "" Then
                sTrasladadosA = "-"
            End If
            If sTrasladadosA <> "-" Then
                ' Entries look like "tax|rate|amount" joined by "||". With factor 0.5,
                ' "A|0.16|160" is stored as "A|0.16|80.00" and adds 80.00 under key "A|0.160000",
                ' so "0.16" and "0.160000" merge.
                Dim aTrasladosAux() As String = Split(sTrasladadosA, "||", -1, CompareMethod.Text)
                sTrasladadosA = ""
                For I6 As Integer = 0 To UBound(aTrasladosAux)
                    Dim auxIter As String() = Split(aTrasladosAux(I6), "|", -1, CompareMethod.Text)
                    Dim llaveTR As String = auxIter(0) & "|" & CVDoble(auxIter(1)).ToString("0.000000")
                    Dim acumTr As Double = Math.Round(CVDoble(auxIter(2)) * dTipoCambioA, 2)
                    sTrasladadosA &= If(I6 = 0, "", "||") & auxIter(0) & "|" & auxIter(1) & "|" & acumTr.ToString("0.00")
                    ' Linear search for the key; on a match the amount is added and the key
                    ' cleared to signal that no new entry is needed.
                    For I30 As Integer = 0 To iTras
                        If llaveTR = aTras(0, I30) Then
                            acumTr = acumTr + CVDoble(aTras(3, I30))
                            aTras(3, I30) = acumTr.ToString("0.00")
                            llaveTR = ""
                            Exit For
                        End If
                    Next
                    ' An unmatched key becomes a new column in aTras holding this document's
                    ' amount.
                    If llaveTR <> "" Then
                        iTras = iTras + 1
                        ReDim Preserve aTras(3, iTras)
                        aTras(0, iTras) = llaveTR
                        aTras(1, iTras) = auxIter(0)
                        aTras(2, iTras) = auxIter(1)
                        aTras(3, iTras) = acumTr.ToString("0.00")
                    End If
                Next
            End If

            If sRetencionesA = "" Then
                sRetencionesA = "-"
            End If
            If sRetencionesA <> "" And sRetencionesA <> "-" Then
                ' Withholdings use the shorter "tax|amount" form and are keyed by the tax alone.
                Dim aRetencionesAux() As String = Split(sRetencionesA, "||", -1, CompareMethod.Text)
                sRetencionesA = ""
                For I6 As Integer = 0 To UBound(aRetencionesAux)
                    Dim auxIter As String() = Split(aRetencionesAux(I6), "|", -1, CompareMethod.Text)
                    Dim llaveTR As String = auxIter(0)
                    Dim acumRe As Double = Math.Round(CVDoble(auxIter(1)) * dTipoCambioA, 2)
                    sRetencionesA &= If(I6 = 0, "", "||") & auxIter(0) & "|" & acumRe.ToString("0.00")
                    For I30 As Integer = 0 To iRet
                        If llaveTR = aRet(0, I30) Then
                            acumRe = acumRe + CVDoble(aRet(1, I30))
                            aRet(1, I30) = acumRe.ToString("0.00")
                            llaveTR = ""
                            Exit For
                        End If
                    Next
                    If llaveTR <> "" Then
                        iRet = iRet + 1
                        ReDim Preserve aRet(1, iRet)
                        aRet(0, iRet) = llaveTR
                        aRet(1, iRet) = acumRe.ToString("0.00")
                    End If
                Next
            End If

            ' The payment total is the sum of the amounts paid across all listed documents.
            dMontoPago = dMontoPago + CVDoble(aCFDIsPagados(I3 + 2))
            'Guardar en los Pagos del CFDI
            Dim sLlave As String = aCFDIsPagados(I3 + 1)
            Dim iNumPago As Integer = 0
            If dictNumPagos.ContainsKey(sLlave) Then
                iNumPago = dictNumPagos(sLlave) + 1
                dictNumPagos(sLlave) = iNumPago
            Else
                dictNumPagos.Add(sLlave, 0)
            End If

            Dim drXs As DataRow()
            ' Existing rows for this UUID; if the nth one (iNumPago) exists it is overwritten,
            ' otherwise a new row is added.
            drXs = dsXMLs.Tables("CFDIs_Pagos").Select("UUID_Pago = '" & sLlave & "'")
            cb = New OleDb.OleDbCommandBuilder(adXMLs)

            If drXs Is Nothing OrElse Not drXs.Count > iNumPago Then
                ' Grows the array so that the new row sits at index iNumPago.
                ReDim Preserve drXs(iNumPago)
                drXs(iNumPago) = dsXMLs.Tables("CFDIs_Pagos").NewRow

                drXs(iNumPago).BeginEdit()
                drXs(iNumPago).Item("IdXML_Pago") = IdXML
                drXs(iNumPago).Item("IdXML_Origen") = aCFDIsPagados(I3)
                drXs(iNumPago).Item("UUID_Pago") = sLlave
                drXs(iNumPago).Item("MontoPago") = aCFDIsPagados(I3 + 2)
                drXs(iNumPago).Item("Moneda") = aCFDIsPagados(I3 + 3)
                drXs(iNumPago).Item("TipCamb") = aCFDIsPagados(I3 + 4)
                drXs(iNumPago).Item("Trasladados") = sTrasladadosA
                drXs(iNumPago).Item("Retenciones") = sRetencionesA
                drXs(iNumPago).EndEdit()
                dsXMLs.Tables("CFDIs_Pagos").Rows.Add(drXs(iNumPago))

                ' Each new or changed row is saved immediately, so rows written before an
                ' exception remain stored.
                adXMLs.Update(dsXMLs, "CFDIs_Pagos")
                dsXMLs.AcceptChanges()
            Else
                drXs(iNumPago).BeginEdit()
                drXs(iNumPago).Item("IdXML_Pago") = IdXML
                drXs(iNumPago).Item("IdXML_Origen") = aCFDIsPagados(I3)
                drXs(iNumPago).Item("UUID_Pago") = sLlave
                drXs(iNumPago).Item("MontoPago") = aCFDIsPagados(I3 + 2)
                drXs(iNumPago).Item("Moneda") = aCFDIsPagados(I3 + 3)
                drXs(iNumPago).Item("TipCamb") = aCFDIsPagados(I3 + 4)
                drXs(iNumPago).Item("Trasladados") = sTrasladadosA
                drXs(iNumPago).Item("Retenciones") = sRetencionesA
                drXs(iNumPago).EndEdit()

                adXMLs.Update(dsXMLs, "CFDIs_Pagos")
                dsXMLs.AcceptChanges()
            End If
        Next
        dsXMLs.Dispose()
        adXMLs.Dispose()
        ' Joins the accumulated taxes in the same "||"-separated form; with none collected the
        ' output is "-".
        If iTras >= 0 Then
            For I5 As Integer = 0 To iTras
                sTrasladados &= If(I5 = 0, "", "||") & aTras(1, I5) & "|" & aTras(2, I5) & "|" & aTras(3, I5)
            Next
        Else
            sTrasladados = "-"
        End If
        If iRet >= 0 Then
            For I5 As Integer = 0 To iRet
                sRetenciones &= If(I5 = 0, "", "||") & aRet(0, I5) & "|" & aRet(1, I5)
            Next
        Else
            sRetenciones = "-"
        End If
        dsXML = Nothing
        adXML = Nothing
        dsXMLs = Nothing
        adXMLs = Nothing
        ' False means the whole payment was processed.
        Return False
    End Function

End Module

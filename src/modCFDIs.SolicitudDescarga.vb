' Reads and writes CFDI payment links and the records of bulk-download requests kept in the
' CFDIs_SolicitudDescarga table, all through the shared OleDb connection cnnCFDIs.
' pfrCFDI_Pago_CFDIsPagados first gathers the documents covered by one payment, as a flat
' five-value-per-record buffer, and then expands each record into a 15-row column of a
' caller-supplied grid. The request functions share one pattern: fill a DataSet, map the row
' fields one for one onto SolicitudDescargaRespuesta, and on any exception show a message box
' whose text names the stage that failed. pfrCFDI_SolicitudDescarga_Guardar is the single writer,
' used by the decompress-and-load step.
Imports System.Xml
Imports System.Text
Imports ACE.modACE_Comun
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Net.Mail
Imports Newtonsoft.Json
Imports System.Web.HttpUtility

Partial Module modCFDIs

    ''' <summary>
    ''' Returns the number of documents paid by the CFDI whose UUID is sUUID_Pago, and fills
    ''' aCFDI_Pagados with one column per document. The payment links come from the CFDIs_Pagos
    ''' table when stored there, and otherwise from pfrCFDI_PagoDatos. Returns 0 and leaves the
    ''' caller's array untouched when the UUID is not found or no links exist.
    ''' </summary>
    Public Function pfrCFDI_Pago_CFDIsPagados( _
                    ByVal sUUID_Pago As String, _
                    ByRef aCFDI_Pagados(,) As String) As Integer

        Dim sSQL As New StringBuilder
        Dim daCFDIs As OleDb.OleDbDataAdapter
        Dim dsCFDIs As DataSet
        Dim drCFDI As DataRow

        Dim daCFDIs_Pagos As OleDb.OleDbDataAdapter
        Dim dsCFDIs_Pagos As DataSet
        Dim drCFDI_Pago As DataRow
        Dim cbCFDIs_Pagos As OleDb.OleDbCommandBuilder
        ' Flat buffer of payment links, five slots per record: IdXML_Origen, UUID_Pago, MontoPago,
        ' Moneda, TipCamb. It starts with zero elements, so Length \ 5 gives the record count at
        ' every point.
        Dim aCPago(-1) As String
        Dim iCPago As Integer = 0
        Dim dMontoPago As Double
        Dim sMoneda As String
        Dim dTipCamb As Double
        Dim sTrasladados As String
        Dim sRetenciones As String
        Dim cbCFDIs As OleDb.OleDbCommandBuilder

        pfrCFDI_Pago_CFDIsPagados = 0

        sSQL.Append("SELECT CFDIs.* FROM CFDIs WHERE (UUID_CFDI = ?)")

        daCFDIs = New OleDb.OleDbDataAdapter(sSQL.ToString, cnnCFDIs)
        ' A Nothing UUID is bound as an empty string, so the query simply finds no row.
        daCFDIs.SelectCommand.Parameters.AddWithValue("@UUID_CFDI", If(sUUID_Pago, ""))
        daCFDIs.MissingSchemaAction = MissingSchemaAction.AddWithKey

        dsCFDIs = New DataSet
        daCFDIs.Fill(dsCFDIs, "CFDIs")

        ' When no CFDI matches, iCPago stays 0, the loop below never runs and the function returns
        ' 0.
        If dsCFDIs.Tables("CFDIs").Rows.Count > 0 Then
            dMontoPago = 0
            drCFDI = dsCFDIs.Tables("CFDIs").Rows(0)

            ' A zero MontoTotal or the currency "XXX" sends the row to pfrCFDI_PagoDatos with
            ' placeholder values. Or evaluates both comparisons, not just the first.
            If drCFDI("MontoTotal") = 0 Or _
                    drCFDI("Moneda") = "XXX" Then
                sMoneda = "XXX"
                dTipCamb = 0
                sTrasladados = "-"
                sRetenciones = "-"

                ' When pfrCFDI_PagoDatos returns False, the row is rewritten with whatever the
                ' five passed variables hold after the call. The result is saved back through a
                ' command builder created on the same adapter.
                If Not pfrCFDI_PagoDatos( _
                            drCFDI("IdXML"), _
                            drCFDI("UUID_CFDI"), _
                            drCFDI("XML"), _
                            dMontoPago, _
                            sMoneda, _
                            dTipCamb, _
                            sTrasladados, _
                            sRetenciones, _
                            aCPago) Then
                    cbCFDIs = New OleDb.OleDbCommandBuilder(daCFDIs)
                    drCFDI.BeginEdit()
                    drCFDI("MontoTotal") = dMontoPago
                    drCFDI("Moneda") = sMoneda
                    drCFDI("TipCamb") = dTipCamb
                    drCFDI("Trasladados") = sTrasladados
                    drCFDI("Retenciones") = sRetenciones
                    drCFDI.EndEdit()
                    daCFDIs.Update(dsCFDIs, "CFDIs")
                    dsCFDIs.AcceptChanges()
                End If

                ' Record count from the buffer. For example, 15 elements give 3 records.
                iCPago = aCPago.Length \ 5
            Else
                ' Amount and currency were already filled in, so the links are read from
                ' CFDIs_Pagos rows whose IdXML_Pago equals this CFDI's IdXML.
                dMontoPago = drCFDI("MontoTotal")

                sSQL.Clear()
                sSQL.AppendFormat("SELECT CFDIs_Pagos.* FROM CFDIs_Pagos WHERE (CFDIs_Pagos.IdXML_Pago = {0})", drCFDI("IdXML"))

                daCFDIs_Pagos = New OleDb.OleDbDataAdapter(sSQL.ToString, cnnCFDIs)
                daCFDIs_Pagos.MissingSchemaAction = MissingSchemaAction.AddWithKey

                dsCFDIs_Pagos = New DataSet
                daCFDIs_Pagos.Fill(dsCFDIs_Pagos, "CFDIs_Pagos")

                For Each drCFDI_Pago In dsCFDIs_Pagos.Tables("CFDIs_Pagos").Rows
                    ' Grows the buffer by one five-slot record per row. The first row gives
                    ' indices 0 to 4, and the second gives 5 to 9.
                    ReDim Preserve aCPago(iCPago * 5 + 4)
                    aCPago(iCPago * 5 + 0) = drCFDI_Pago("IdXML_Origen")
                    aCPago(iCPago * 5 + 1) = drCFDI_Pago("UUID_Pago")
                    aCPago(iCPago * 5 + 2) = drCFDI_Pago("MontoPago")
                    aCPago(iCPago * 5 + 3) = drCFDI_Pago("Moneda")
                    aCPago(iCPago * 5 + 4) = drCFDI_Pago("TipCamb")
                    iCPago = iCPago + 1
                Next

                daCFDIs_Pagos.Dispose()
                dsCFDIs_Pagos.Dispose()
                daCFDIs_Pagos.Dispose()
                daCFDIs_Pagos = Nothing
                dsCFDIs_Pagos = Nothing

                ' No stored links, so pfrCFDI_PagoDatos is asked to fill aCPago. Its return value
                ' is ignored here, and the count is taken from the buffer length afterwards.
                If iCPago = 0 Then
                    pfrCFDI_PagoDatos( _
                                drCFDI("IdXML"), _
                                drCFDI("UUID_CFDI"), _
                                drCFDI("XML"), _
                                0, _
                                "", _
                                0, _
                                "", _
                                "", _
                                aCPago)
                    iCPago = aCPago.Length \ 5
                End If
            End If
        End If

        daCFDIs.Dispose()
        dsCFDIs.Dispose()

        If iCPago > 0 Then
            ' 15 rows by iCPago columns. With 3 records, the grid runs from (0,0) to (14,2).
            ReDim aCFDI_Pagados(14, iCPago - 1)
        End If

        ' Each record's slot 1 (UUID_Pago) is looked up in CFDIs to build column K. When the
        ' lookup finds nothing, column K keeps its empty entries.
        For K As Integer = 0 To iCPago - 1

            sSQL.Clear()
            sSQL.Append("SELECT CFDIs.* FROM CFDIs WHERE (UUID_CFDI = ?)")

            daCFDIs = New OleDb.OleDbDataAdapter(sSQL.ToString, cnnCFDIs)
            daCFDIs.SelectCommand.Parameters.AddWithValue("@UUID_CFDI", If(aCPago(K * 5 + 1), ""))
            daCFDIs.MissingSchemaAction = MissingSchemaAction.AddWithKey

            dsCFDIs = New DataSet
            daCFDIs.Fill(dsCFDIs, "CFDIs")

            If dsCFDIs.Tables("CFDIs").Rows.Count > 0 Then
                drCFDI = dsCFDIs.Tables("CFDIs").Rows(0)
                aCFDI_Pagados(0, K) = drCFDI("Tipo_CFDI")
                aCFDI_Pagados(1, K) = drCFDI("UUID_CFDI")
                aCFDI_Pagados(2, K) = drCFDI("RFC_Emisor")
                aCFDI_Pagados(3, K) = drCFDI("Emisor")
                aCFDI_Pagados(4, K) = drCFDI("RFC_Receptor")
                aCFDI_Pagados(5, K) = drCFDI("Receptor")
                aCFDI_Pagados(6, K) = drCFDI("MontoTotal")

                ' Moneda and TipCamb are copied only when not DBNull, so rows 7 and 8 stay Nothing
                ' for rows without them.
                If Not IsDBNull(drCFDI("Moneda")) Then
                    aCFDI_Pagados(7, K) = drCFDI("Moneda")
                End If

                If Not IsDBNull(drCFDI("TipCamb")) Then
                    aCFDI_Pagados(8, K) = drCFDI("TipCamb")
                End If

                aCFDI_Pagados(9, K) = pffFecha(drCFDI("FechaCertificacion"), "FT", True)
                aCFDI_Pagados(10, K) = drCFDI("Trasladados")
                aCFDI_Pagados(11, K) = drCFDI("Retenciones")
                ' Rows 12 to 14 always receive the fixed values "", "0" and "-".
                aCFDI_Pagados(12, K) = ""
                aCFDI_Pagados(13, K) = "0"
                aCFDI_Pagados(14, K) = "-"
            End If

            daCFDIs.Dispose()
            dsCFDIs.Dispose()
        Next

        daCFDIs = Nothing
        dsCFDIs = Nothing

        ' The return value equals the number of columns in aCFDI_Pagados. Unmatched lookups are
        ' still counted.
        pfrCFDI_Pago_CFDIsPagados = iCPago

    End Function

#Region "Commands CFDI"

    ''' <summary>
    ''' Summary state for one month's requests, as returned by pfrCFDI_EstadoSolicitudDescarga.
    ''' NoDescargados is an alias with the same value (0) as SinSolicitues, so the two cannot be
    ''' told apart at runtime.
    ''' </summary>
    Public Enum EstadoMesDescarga
        SinSolicitues
        EnProceso
        Rechazada
        Terminado
        NoDescargados = SinSolicitues
    End Enum

    ''' <summary>
    ''' Inserts or updates the stored row for solicitudDescarga.idSolicitud. Returns False when the
    ''' work finishes without an exception, and True after an exception has been caught and reported
    ''' in a message box. sMensaje is reassigned at each stage so the message names the step that
    ''' failed.
    ''' </summary>
    Function pfrCFDI_SolicitudDescarga_Guardar(
              ByVal solicitudDescarga As DescargaCFDI.SAT_DescargaCFDI.SolicitudDescargaRespuesta) As Boolean
        Dim sReturnValue As Boolean
        Dim sMensaje As String
        Dim sSQL As String
        Dim daSoliticudes As OleDb.OleDbDataAdapter
        Dim dsSolicitudes As DataSet
        Dim drSolicitud As DataRow
        Dim cbSolicitudes As OleDb.OleDbCommandBuilder

        sMensaje = "Error al cargar la solicitud de descarga masiva al SAT"
        Try
            sSQL = "SELECT * FROM CFDIs_SolicitudDescarga"
            sSQL += " WHERE (idSolicitud = ?)"
            sSQL += " ORDER BY fechaSolicitud DESC"

            daSoliticudes = New OleDb.OleDbDataAdapter(sSQL, cnnCFDIs)
            ' A Nothing idSolicitud is bound as an empty string.
            daSoliticudes.SelectCommand.Parameters.AddWithValue("@idSolicitud", If(solicitudDescarga.idSolicitud, ""))
            dsSolicitudes = New DataSet
            daSoliticudes.MissingSchemaAction = MissingSchemaAction.AddWithKey
            daSoliticudes.Fill(dsSolicitudes, "CFDIs_SolicitudDescarga")
            ' The builder derives the INSERT and UPDATE commands from this SELECT. It relies on
            ' the key schema loaded through MissingSchemaAction.AddWithKey.
            cbSolicitudes = New OleDb.OleDbCommandBuilder(daSoliticudes)

            drSolicitud = Nothing
            If dsSolicitudes.Tables("CFDIs_SolicitudDescarga").Rows.Count > 0 Then
                drSolicitud = dsSolicitudes.Tables("CFDIs_SolicitudDescarga").Rows(0)
            End If

            ' New request: every field is copied, including the identifying ones (RFC, emitted
            ' flag, year, month and date range).
            If drSolicitud Is Nothing Then
                sMensaje = "Error al guardar una nueva la solicitud de descarga masiva al SAT"
                drSolicitud = dsSolicitudes.Tables("CFDIs_SolicitudDescarga").NewRow
                drSolicitud.BeginEdit()
                drSolicitud("idSolicitud") = solicitudDescarga.idSolicitud
                drSolicitud("rfcSolicitante") = solicitudDescarga.rfcSolicitante
                drSolicitud("solicitaEmitidos") = solicitudDescarga.solicitaEmitidos
                drSolicitud("ejercicio") = solicitudDescarga.ejercicio
                drSolicitud("mes") = solicitudDescarga.mes
                drSolicitud("fechaSolicitud") = solicitudDescarga.fechaSolicitud
                drSolicitud("fechaInicio") = solicitudDescarga.fechaInicio
                drSolicitud("fechaFinal") = solicitudDescarga.fechaFinal
                drSolicitud("nuevaVerificacion") = solicitudDescarga.nuevaVerificacion
                drSolicitud("idPaquete") = solicitudDescarga.idPaquete
                drSolicitud("fechaVerificacion") = solicitudDescarga.fechaVerificacion
                drSolicitud("archivoDescarga") = solicitudDescarga.archivoDescarga
                drSolicitud("descargado") = solicitudDescarga.descargado
                drSolicitud("descompactado") = solicitudDescarga.descompactado
                drSolicitud("VSD_Mensaje") = solicitudDescarga.VSD_Mensaje
                drSolicitud("VSD_EstadoSolicitud") = solicitudDescarga.VSD_EstadoSolicitud
                drSolicitud("VSD_CodEstatus") = solicitudDescarga.VSD_CodEstatus
                drSolicitud("VSD_CodigoEstadoSolicitud") = solicitudDescarga.VSD_CodigoEstadoSolicitud
                drSolicitud("VSD_NumeroCFDIs") = solicitudDescarga.VSD_NumeroCFDIs

                drSolicitud.EndEdit()
                ' The row is added only after EndEdit. Its Added state makes Update issue an
                ' INSERT.
                dsSolicitudes.Tables("CFDIs_SolicitudDescarga").Rows.Add(drSolicitud)
                daSoliticudes.Update(dsSolicitudes, "CFDIs_SolicitudDescarga")
                dsSolicitudes.AcceptChanges()
            Else
                ' Existing request: only verification, package, download and status fields change.
                ' The identifying fields and fechaSolicitud keep their stored values.
                sMensaje = "Error al editar la solicitud de descarga masiva al SAT"

                drSolicitud.BeginEdit()
                drSolicitud("nuevaVerificacion") = solicitudDescarga.nuevaVerificacion
                drSolicitud("idPaquete") = solicitudDescarga.idPaquete
                drSolicitud("fechaVerificacion") = solicitudDescarga.fechaVerificacion
                drSolicitud("archivoDescarga") = solicitudDescarga.archivoDescarga
                drSolicitud("descargado") = solicitudDescarga.descargado
                drSolicitud("descompactado") = solicitudDescarga.descompactado
                drSolicitud("VSD_Mensaje") = solicitudDescarga.VSD_Mensaje
                drSolicitud("VSD_EstadoSolicitud") = solicitudDescarga.VSD_EstadoSolicitud
                drSolicitud("VSD_CodEstatus") = solicitudDescarga.VSD_CodEstatus
                drSolicitud("VSD_CodigoEstadoSolicitud") = solicitudDescarga.VSD_CodigoEstadoSolicitud
                drSolicitud("VSD_NumeroCFDIs") = solicitudDescarga.VSD_NumeroCFDIs

                drSolicitud.EndEdit()
                daSoliticudes.Update(dsSolicitudes, "CFDIs_SolicitudDescarga")
                dsSolicitudes.AcceptChanges()
            End If

            sReturnValue = False
        Catch ex As Exception
            sMensaje += String.Format(", Error: {0}", ex.Message)

            MsgBox(sMensaje, MsgBoxStyle.Critical, "Solicitud de descarga de CFDI")

            sReturnValue = True
        End Try

        pfrCFDI_SolicitudDescarga_Guardar = sReturnValue

    End Function

    ''' <summary>
    ''' Finds stored requests matching the RFC, emitted flag, year, month and exact start and end
    ''' dates. The match count goes into iCantSol, and the newest match (by fechaSolicitud) is
    ''' returned as a SolicitudDescargaRespuesta. Returns Nothing when there is no match or when an
    ''' exception is reported.
    ''' </summary>
    Public Function pfrCFDI_SolicitudDescarga(
                            ByVal rfcSolicitante As String,
                            ByVal solicitaEmitidos As Boolean,
                            ByVal ejercicio As String,
                            ByVal mes As String,
                            ByVal fechaInicio As DateTime,
                            ByVal fechaFinal As DateTime,
                            ByRef iCantSol As Integer) As DescargaCFDI.SAT_DescargaCFDI.SolicitudDescargaRespuesta
        Dim sLogFile As String
        Dim sMensaje As String
        Dim sSQL As String
        Dim daSoliticudes As OleDb.OleDbDataAdapter
        Dim dsSolicitudes As DataSet
        Dim drSolicitud As DataRow

        sMensaje = "Error al cargar la solicitud de descarga masiva al SAT"
        Try
            iCantSol = 0

            sSQL = "SELECT * FROM CFDIs_SolicitudDescarga"
            ' solicitaEmitidos goes into the SQL text as its string form, and the dates as text
            ' from pffFecha_Busq. Only the three ? placeholders are bound, and OleDb binds them by
            ' position, so the AddWithValue calls must keep the order rfcSolicitante, ejercicio,
            ' mes.
            sSQL += String.Format(" WHERE (rfcSolicitante = ? AND solicitaEmitidos = {0} AND ejercicio = ?", solicitaEmitidos)
            sSQL += String.Format(" AND mes = ? AND fechaInicio = {0} AND fechaFinal = {1})", pffFecha_Busq(fechaInicio, False), pffFecha_Busq(fechaFinal, False))
            sSQL += " ORDER BY fechaSolicitud DESC"

            daSoliticudes = New OleDb.OleDbDataAdapter(sSQL, cnnCFDIs)
            daSoliticudes.SelectCommand.Parameters.AddWithValue("@rfcSolicitante", If(rfcSolicitante, ""))
            daSoliticudes.SelectCommand.Parameters.AddWithValue("@ejercicio", If(ejercicio, ""))
            daSoliticudes.SelectCommand.Parameters.AddWithValue("@mes", If(mes, ""))
            dsSolicitudes = New DataSet
            daSoliticudes.MissingSchemaAction = MissingSchemaAction.AddWithKey
            daSoliticudes.Fill(dsSolicitudes, "CFDIs_SolicitudDescarga")
            ' iCantSol is set before any row is read, so the caller gets the count even if the
            ' mapping below throws.
            iCantSol = dsSolicitudes.Tables("CFDIs_SolicitudDescarga").Rows.Count

            If iCantSol < 1 Then
                Return Nothing
            End If

            sMensaje = "Error al verificar la solicitud de descarga masiva al SAT"

            ' Rows are sorted by fechaSolicitud descending, so row 0 is the most recent request.
            drSolicitud = dsSolicitudes.Tables("CFDIs_SolicitudDescarga").Rows(0)

            Dim solicitudDescarga As New DescargaCFDI.SAT_DescargaCFDI.SolicitudDescargaRespuesta

            solicitudDescarga.idSolicitud = drSolicitud("idSolicitud")
            solicitudDescarga.rfcSolicitante = drSolicitud("rfcSolicitante")
            solicitudDescarga.solicitaEmitidos = drSolicitud("solicitaEmitidos")
            solicitudDescarga.ejercicio = drSolicitud("ejercicio")
            solicitudDescarga.mes = drSolicitud("mes")
            solicitudDescarga.fechaSolicitud = drSolicitud("fechaSolicitud")
            solicitudDescarga.fechaInicio = drSolicitud("fechaInicio")
            solicitudDescarga.fechaFinal = drSolicitud("fechaFinal")
            solicitudDescarga.nuevaVerificacion = drSolicitud("nuevaVerificacion")
            solicitudDescarga.idPaquete = drSolicitud("idPaquete")
            solicitudDescarga.fechaVerificacion = drSolicitud("fechaVerificacion")
            solicitudDescarga.archivoDescarga = drSolicitud("archivoDescarga")
            solicitudDescarga.descargado = drSolicitud("descargado")
            solicitudDescarga.descompactado = drSolicitud("descompactado")
            solicitudDescarga.VSD_Mensaje = drSolicitud("VSD_Mensaje")
            solicitudDescarga.VSD_EstadoSolicitud = drSolicitud("VSD_EstadoSolicitud")
            solicitudDescarga.VSD_CodEstatus = drSolicitud("VSD_CodEstatus")
            solicitudDescarga.VSD_CodigoEstadoSolicitud = drSolicitud("VSD_CodigoEstadoSolicitud")
            solicitudDescarga.VSD_NumeroCFDIs = drSolicitud("VSD_NumeroCFDIs")

            Return solicitudDescarga
        Catch ex As Exception
            sMensaje += String.Format(", Error: {0}", ex.Message)

            MsgBox(sMensaje, MsgBoxStyle.Critical, "Solicitud de descarga de CFDI")

            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Classifies the requests for one RFC, direction, year, month and date range. First it counts
    ''' them into iCantSol, then loads them to choose Terminado, EnProceso or Rechazada in that
    ''' order of priority. Exceptions are reported and yield SinSolicitues.
    ''' </summary>
    Public Function pfrCFDI_EstadoSolicitudDescarga(
                            ByVal rfcSolicitante As String,
                            ByVal solicitaEmitidos As Boolean,
                            ByVal ejercicio As String,
                            ByVal mes As String,
                            ByVal fechaInicio As DateTime,
                            ByVal fechaFinal As DateTime,
                            ByRef iCantSol As Integer) As EstadoMesDescarga

        Dim sLogFile As String
        Dim sMensaje As String
        Dim sWhere As String
        Dim sSQL As String
        Dim daSoliticudes As OleDb.OleDbDataAdapter
        Dim dsSolicitudes As DataSet
        Dim drSolicitud As DataRow

        iCantSol = 0

        sMensaje = "Error al cargar la solicitud de descarga masiva al SAT"
        Try
            ' The same WHERE clause serves both queries, so the count and the loaded rows cover
            ' the same set. Placeholder order here is rfcSolicitante, ejercicio, mes, and the
            ' parameters below follow it.
            sWhere = String.Format(" WHERE (rfcSolicitante = ? AND ejercicio = ? AND solicitaEmitidos = {0}",
                                 solicitaEmitidos
                                 )
            sWhere += String.Format(" AND mes = ? AND fechaInicio = {0} AND fechaFinal = {1})", pffFecha_Busq(fechaInicio, False), pffFecha_Busq(fechaFinal, False))

            sSQL = String.Format("SELECT Count(CFDIs_SolicitudDescarga.idSolicitud) AS CantSol FROM CFDIs_SolicitudDescarga {0}", sWhere)

            daSoliticudes = New OleDb.OleDbDataAdapter(sSQL, cnnCFDIs)
            daSoliticudes.SelectCommand.Parameters.AddWithValue("@rfcSolicitante", If(rfcSolicitante, ""))
            daSoliticudes.SelectCommand.Parameters.AddWithValue("@ejercicio", If(ejercicio, ""))
            daSoliticudes.SelectCommand.Parameters.AddWithValue("@mes", If(mes, ""))
            dsSolicitudes = New DataSet
            daSoliticudes.MissingSchemaAction = MissingSchemaAction.AddWithKey
            daSoliticudes.Fill(dsSolicitudes, "CFDIs_SolicitudDescarga")

            If dsSolicitudes.Tables("CFDIs_SolicitudDescarga").Rows.Count < 1 Then
                Return EstadoMesDescarga.SinSolicitues
            End If

            drSolicitud = dsSolicitudes.Tables("CFDIs_SolicitudDescarga").Rows(0)

            ' A COUNT query returns a single row, so iCantSol is the number of matching requests.
            iCantSol = drSolicitud("CantSol")

            If iCantSol <= 0 Then
                Return EstadoMesDescarga.SinSolicitues
            End If


            sSQL = String.Format("SELECT * FROM CFDIs_SolicitudDescarga {0} ORDER BY fechaSolicitud DESC", sWhere)

            daSoliticudes = New OleDb.OleDbDataAdapter(sSQL, cnnCFDIs)
            daSoliticudes.SelectCommand.Parameters.AddWithValue("@rfcSolicitante", If(rfcSolicitante, ""))
            daSoliticudes.SelectCommand.Parameters.AddWithValue("@ejercicio", If(ejercicio, ""))
            daSoliticudes.SelectCommand.Parameters.AddWithValue("@mes", If(mes, ""))
            dsSolicitudes = New DataSet
            daSoliticudes.MissingSchemaAction = MissingSchemaAction.AddWithKey
            daSoliticudes.Fill(dsSolicitudes, "CFDIs_SolicitudDescarga")
            If dsSolicitudes.Tables("CFDIs_SolicitudDescarga").Rows.Count < 1 Then
                Return EstadoMesDescarga.SinSolicitues
            End If

            ' Any one row that is both downloaded and decompressed makes the month Terminado,
            ' whatever the state of the other rows.
            Dim dr() As DataRow = dsSolicitudes.Tables("CFDIs_SolicitudDescarga").Select("descargado = true AND descompactado = true")
            If dr IsNot Nothing AndAlso dr.Count >= 1 Then
                Return EstadoMesDescarga.Terminado
            End If

            dr = Nothing
            ' Otherwise, any row whose VSD_EstadoSolicitud lies outside '4', '5', '6' and '5008'
            ' counts as in progress. For example, states '5' and '3' give EnProceso, while '5' and
            ' '6' fall through to Rechazada.
            dr = dsSolicitudes.Tables("CFDIs_SolicitudDescarga").Select("VSD_EstadoSolicitud <> '4' AND VSD_EstadoSolicitud <> '5' AND VSD_EstadoSolicitud <> '6' AND VSD_EstadoSolicitud <> '5008'")
            If dr IsNot Nothing AndAlso dr.Count >= 1 Then
                Return EstadoMesDescarga.EnProceso
            End If

            Return EstadoMesDescarga.Rechazada

        Catch ex As Exception
            sMensaje += String.Format(", Error: {0}", ex.Message)

            MsgBox(sMensaje, MsgBoxStyle.Critical, "Solicitud de descarga de CFDI")

            Return EstadoMesDescarga.SinSolicitues
        End Try

    End Function

    ''' <summary>
    ''' Returns the requests for one RFC that still need work: not yet both downloaded and
    ''' decompressed, a VSD_EstadoSolicitud outside the four excluded codes, and a nuevaVerificacion
    ''' time already reached. The list is ordered newest first. Returns Nothing, not an empty list,
    ''' when nothing qualifies or an exception is reported, so callers must test for Nothing.
    ''' </summary>
    Public Function pfrCFDI_SolicitudesDescargaPendientes(ByVal rfcSolicitante As String) As List(Of DescargaCFDI.SAT_DescargaCFDI.SolicitudDescargaRespuesta)

        Dim sLogFile As String
        Dim sMensaje As String
        Dim sSQL As String
        Dim daSoliticudes As OleDb.OleDbDataAdapter
        Dim dsSolicitudes As DataSet
        Dim drSolicitud As DataRow

        sMensaje = "Error al cargar la solicitud de descarga masiva al SAT"
        Try
            sSQL = "SELECT * FROM CFDIs_SolicitudDescarga"
            sSQL += " WHERE (rfcSolicitante = ? AND (descargado = false OR descompactado = false) "
            sSQL += " AND VSD_EstadoSolicitud <> '4' AND VSD_EstadoSolicitud <> '5' AND VSD_EstadoSolicitud <> '6' AND VSD_EstadoSolicitud <> '5008'"
            ' Only requests whose next-verification time is at or before Now are picked up, so a
            ' request whose nuevaVerificacion lies in the future is skipped until that time.
            sSQL += String.Format(" AND nuevaVerificacion <= {0})", pffFecha_Busq(Now, True))
            sSQL += " ORDER BY fechaSolicitud DESC"

            daSoliticudes = New OleDb.OleDbDataAdapter(sSQL, cnnCFDIs)
            daSoliticudes.SelectCommand.Parameters.AddWithValue("@rfcSolicitante", If(rfcSolicitante, ""))
            dsSolicitudes = New DataSet
            daSoliticudes.MissingSchemaAction = MissingSchemaAction.AddWithKey
            daSoliticudes.Fill(dsSolicitudes, "CFDIs_SolicitudDescarga")

            If dsSolicitudes.Tables("CFDIs_SolicitudDescarga").Rows.Count < 1 Then
                Return Nothing
            End If

            Dim lSolicitudes = New List(Of DescargaCFDI.SAT_DescargaCFDI.SolicitudDescargaRespuesta)

            sMensaje = "Error al verificar la solicitud de descarga masiva al SAT"

            For Each drSolicitud In dsSolicitudes.Tables("CFDIs_SolicitudDescarga").Rows
                Dim solicitudDescarga As New DescargaCFDI.SAT_DescargaCFDI.SolicitudDescargaRespuesta
                solicitudDescarga.idSolicitud = drSolicitud("idSolicitud")
                solicitudDescarga.rfcSolicitante = drSolicitud("rfcSolicitante")
                solicitudDescarga.solicitaEmitidos = drSolicitud("solicitaEmitidos")
                solicitudDescarga.ejercicio = drSolicitud("ejercicio")
                solicitudDescarga.mes = drSolicitud("mes")
                solicitudDescarga.fechaSolicitud = drSolicitud("fechaSolicitud")
                solicitudDescarga.fechaInicio = drSolicitud("fechaInicio")
                solicitudDescarga.fechaFinal = drSolicitud("fechaFinal")
                solicitudDescarga.nuevaVerificacion = drSolicitud("nuevaVerificacion")
                solicitudDescarga.idPaquete = drSolicitud("idPaquete")
                solicitudDescarga.fechaVerificacion = drSolicitud("fechaVerificacion")
                solicitudDescarga.archivoDescarga = drSolicitud("archivoDescarga")
                solicitudDescarga.descargado = drSolicitud("descargado")
                solicitudDescarga.descompactado = drSolicitud("descompactado")
                solicitudDescarga.VSD_Mensaje = drSolicitud("VSD_Mensaje")
                solicitudDescarga.VSD_EstadoSolicitud = drSolicitud("VSD_EstadoSolicitud")
                solicitudDescarga.VSD_CodEstatus = drSolicitud("VSD_CodEstatus")
                solicitudDescarga.VSD_CodigoEstadoSolicitud = drSolicitud("VSD_CodigoEstadoSolicitud")
                solicitudDescarga.VSD_NumeroCFDIs = drSolicitud("VSD_NumeroCFDIs")

                lSolicitudes.Add(solicitudDescarga)
            Next

            Return lSolicitudes
        Catch ex As Exception
            sMensaje += String.Format(", Error: {0}", ex.Message)

            MsgBox(sMensaje, MsgBoxStyle.Critical, "Solicitud de descarga de CFDI")

            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Counts every stored request for the RFC in the year held in AP_Ejercicio, ignoring
    ''' direction, month and status. Returns 0 on no rows or on a reported exception.
    ''' </summary>
    Public Function pfrCFDI_SolicitudesDescarga(ByVal rfcSolicitante As String) As Long
        Dim sLogFile As String
        Dim sMensaje As String
        Dim sSQL As String
        Dim daSoliticudes As OleDb.OleDbDataAdapter
        Dim dsSolicitudes As DataSet
        Dim drSolicitud As DataRow

        sMensaje = "Error al cargar la solicitud de descarga masiva al SAT"
        Try
            sSQL = "SELECT Count(CFDIs_SolicitudDescarga.idSolicitud) AS CantSol FROM CFDIs_SolicitudDescarga"
            sSQL += " WHERE (rfcSolicitante = ? AND ejercicio = ?)"
            daSoliticudes = New OleDb.OleDbDataAdapter(sSQL, cnnCFDIs)
            daSoliticudes.SelectCommand.Parameters.AddWithValue("@rfcSolicitante", If(rfcSolicitante, ""))
            ' AP_Ejercicio is turned into text with CStr before binding, to match the way
            ' ejercicio is bound elsewhere in this module.
            daSoliticudes.SelectCommand.Parameters.AddWithValue("@ejercicio", If(CStr(AP_Ejercicio), ""))
            dsSolicitudes = New DataSet
            daSoliticudes.MissingSchemaAction = MissingSchemaAction.AddWithKey
            daSoliticudes.Fill(dsSolicitudes, "CFDIs_SolicitudDescarga")

            If dsSolicitudes.Tables("CFDIs_SolicitudDescarga").Rows.Count < 1 Then
                Return 0
            End If

            drSolicitud = dsSolicitudes.Tables("CFDIs_SolicitudDescarga").Rows(0)

            Return drSolicitud("CantSol")
        Catch ex As Exception
            sMensaje += String.Format(", Error: {0}", ex.Message)

            MsgBox(sMensaje, MsgBoxStyle.Critical, "Solicitud de descarga de CFDI")

            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Decompresses the downloaded package for respuestaDescarga and loads the extracted files.
    ''' When at least one file is extracted, it marks the request descompactado, persists it with
    ''' pfrCFDI_SolicitudDescarga_Guardar and returns True. Otherwise it adds a line to the
    ''' request's log and returns False.
    ''' </summary>
    Public Function pfrCFDI_SolicitudesDescargaPendientes_DescompactarArchivosYCargar(
                        ByRef respuestaDescarga As DescargaCFDI.SAT_DescargaCFDI.SolicitudDescargaRespuesta) As Boolean

        Dim lArhivosDescomprimidos = pfrCFDI_SolicitudesDescargaPendientes_DescompactarArchivo(respuestaDescarga)

        If lArhivosDescomprimidos.Count > 0 Then
            pfrCFDI_SolicitudesDescargaPendientes_CargarArchivos(respuestaDescarga, lArhivosDescomprimidos)
            respuestaDescarga.descompactado = True
            ' The result of the save is not checked, so True is returned even if the save reported
            ' an error.
            pfrCFDI_SolicitudDescarga_Guardar(respuestaDescarga)
            Return True
        Else
            respuestaDescarga.log.AppendLine("No ha sido posible descompactar archivos")
            Return False
        End If

    End Function

#End Region

End Module

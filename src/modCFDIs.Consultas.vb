' Loads CFDI records from the OLE DB database behind cnnCFDIs by building Access-style SQL from a
' date range, state, direction, a CFDI type bitmask, payment method and counterpart RFC.
' pfrCFDIs_Datos fills caller arrays with one row per CFDI, plus one row per payment record of
' payment CFDIs. pfrCFDIs_Datos_RFCs collects the distinct counterpart RFCs for similar filters,
' and pfrCFDI_Canceladas flags given UUIDs as cancelled. Before reading, the loaders backfill
' missing columns through pfrCFDIs_CargarDatosAdd and a payment-data pass, saving each changed row
' at once. The functions with error handlers return False on success and True after showing a
' message box.
Imports System.Xml
Imports System.Text

Partial Module modCFDIs
#Region "CFDIs"


  ''' <summary>
  ''' Builds one SELECT whose WHERE clause sits in a single parenthesis that is closed at the end,
  ''' and runs two backfill passes that write to the database. It then copies the rows into aCFDIs
  ''' (16 columns by row) and aEstadoCFDI, with iCFDI returning the row count. On a runtime error
  ''' the handler shows sErrContexto, whose numbered suffix marks the last step reached.
  ''' </summary>
  Public Function pfrCFDIs_Datos(ByRef aCFDIs(,) As String, ByRef aEstadoCFDI() As Long, ByRef iCFDI As Integer, fInicio As Date, fTerminacion As Date, iEstado As Integer, iTipoDoc As Integer, iTipoCfdi As Integer, iMetodoPago As Integer, sEM_RFC As String, sRFC_Filtro As String, sFiltroEspecial As String, boMovFormaPago As Boolean) As Boolean
    On Error GoTo ErrorCarga
    Dim sErrContexto As String = "Error al cargar los datos de los CFDIs desde la base de datos"
    Dim stbComando As New StringBuilder
    Dim iOrden As Integer

    ' With an empty sFiltroEspecial, rows are selected by certification date. The end bound is the
    ' day after fTerminacion and is exclusive, so every hour of the last day is included. A
    ' non-empty sFiltroEspecial is inserted as raw SQL in place of the date range.
    If sFiltroEspecial = "" Then
      stbComando.AppendFormat("SELECT CFDIs.* FROM CFDIs WHERE (CFDIs.FechaCertificacion >= {0} AND CFDIs.FechaCertificacion < {1}", pffFecha_Busq(fInicio, False), pffFecha_Busq(fTerminacion.AddDays(1), False))
    Else
      stbComando.AppendFormat("SELECT CFDIs.* FROM CFDIs WHERE ({0}", sFiltroEspecial)
    End If

    ' Rows flagged as duplicates are left out; IsNull is the Access SQL function, so rows never
    ' marked are kept.
    stbComando.Append(" AND (IsNull(CFDIs.Duplicado) OR CFDIs.Duplicado = False)")

    ' States 1 to 3 each exclude their own Estado code, a fixed set of other codes and any
    ' cancelled row; any other iEstado adds no state or cancellation filter.
    Select Case iEstado
      Case 1 ' --- CFDIs por aplicar
        stbComando.Append(" AND CFDIs.Estado <> 1 AND CFDIs.Estado <> 12 AND CFDIs.Estado <> 13 AND CFDIs.Estado <> 15 AND CFDIs.Cancelado = 0")
      Case 2 ' --- CFDIs aplicados a reportes y acumulados
        stbComando.Append(" AND CFDIs.Estado <> 2 AND CFDIs.Estado <> 12 AND CFDIs.Estado <> 14 AND CFDIs.Estado <> 15 AND CFDIs.Cancelado = 0")
      Case 3 ' --- CFDIs aplicados a reportes pendientes
        stbComando.Append(" AND CFDIs.Estado <> 3 AND CFDIs.Estado <> 13 AND CFDIs.Estado <> 14 AND CFDIs.Estado <> 15 AND CFDIs.Cancelado = 0")
    End Select

    sErrContexto = "Error al cargar los datos de los CFDIs desde la base de datos (2)"
    ' iTipoDoc 0 keeps CFDIs issued by sEM_RFC, and any other value keeps those it received.
    ' Single quotes are doubled so the RFC stays inside the SQL literal.
    If iTipoDoc = 0 Then
      stbComando.Append(String.Format(" AND CFDIs.RFC_Emisor = '{0}'", Replace(sEM_RFC, "'", "''")))
    Else
      stbComando.Append(String.Format(" AND CFDIs.RFC_Receptor = '{0}'", Replace(sEM_RFC, "'", "''")))
    End If

    ' The bitmask becomes an IN list: for example, 5 (bits 1 and 4) gives Tipo_CFDI In ('Ingreso',
    ' 'Pago'). Bits 4 and 32 both add 'Pago', so setting both repeats it without changing the
    ' match. Bit 32 also triggers the payment expansion further down.
    If iTipoCfdi <> 0 Then
      Dim sTiposCFDI As String
      sTiposCFDI = ""
      If (iTipoCfdi And 1) <> 0 Then 'cfdi tipo ingreso
        sTiposCFDI = "'Ingreso'"
      End If

      If (iTipoCfdi And 2) <> 0 Then 'cfdi tipo egreso
        sTiposCFDI &= If(sTiposCFDI = "", "", ", ") & "'Egreso'"
      End If
      If (iTipoCfdi And 4) <> 0 Then 'cfdi tipo pago
        sTiposCFDI &= If(sTiposCFDI = "", "", ", ") & "'Pago'"
      End If
      If (iTipoCfdi And 32) <> 0 Then 'cfdi tipo pago (Complemento de Pagos)
        sTiposCFDI &= If(sTiposCFDI = "", "", ", ") & "'Pago'"
      End If
      If (iTipoCfdi And 8) <> 0 Then 'cfdi tipo nómina
        sTiposCFDI &= If(sTiposCFDI = "", "", ", ") & "'Nómina'"
      End If
      If (iTipoCfdi And 16) <> 0 Then 'cfdi tipo traslado
        sTiposCFDI &= If(sTiposCFDI = "", "", ", ") & "'Traslado'"
      End If

      stbComando.Append(String.Format(" AND Tipo_CFDI In ({0})", sTiposCFDI))
    End If

    sErrContexto = "Error al cargar los datos de los CFDIs desde la base de datos (3)"
    ' The query is closed and handed to the backfill before the payment-method filter is added, so
    ' rows with an empty MetodoPago get it from their XML first and can then match that filter.
    ' The return value is not checked.
    pfrCFDIs_CargarDatosAdd(stbComando.ToString & ")")

    sErrContexto = "Error al cargar los datos de los CFDIs desde la base de datos (4)"
    ' 0 adds nothing, and values other than 0, 1 and 2 add nothing either.
    If iMetodoPago = 0 Then 'Cualquier método de pago
    ElseIf iMetodoPago = 1 Then 'Forma de pago definida y que no es pago en una sola exhibición
      stbComando.Append(" AND MetodoPago <> '99' AND Not IsNull(MetodoPago)")
    ElseIf iMetodoPago = 2 Then 'Pago en sola exhibición
      stbComando.Append(" AND MetodoPago = '99'")
    End If

    ' The sentinel is the first entry pfrCFDIs_Datos_RFCs puts in its RFC list, so choosing it, or
    ' leaving the filter empty, skips counterpart filtering.
    If sRFC_Filtro <> "" And sRFC_Filtro <> "--- Todos los RFC ---" And sRFC_Filtro.Trim <> "TodoslosRFC" Then
      If sRFC_Filtro <> sEM_RFC Then
        ' A counterpart RFC other than the own one matches on either side of the CFDI.
        stbComando.Append(" AND (CFDIs.RFC_Emisor = '" & Replace(sRFC_Filtro, "'", "''") & "' OR CFDIs.RFC_Receptor = '" & Replace(sRFC_Filtro, "'", "''") & "')")
      Else
        ' When the filter equals sEM_RFC, the side depends on the state. Combined with the earlier
        ' direction filter, iEstado 1 with iTipoDoc 0 keeps only CFDIs where sEM_RFC is both
        ' issuer and receiver.
        Select Case iEstado
          Case 1 ' --- CFDIs por aplicar
            Select Case iTipoDoc
              Case 0 'CFDIs por aplicar Recibidos
                stbComando.Append(" AND CFDIs.RFC_Receptor = '" & Replace(sRFC_Filtro, "'", "''") & "'")
              Case 1 ' por aplicar emitidos
                stbComando.Append(" AND CFDIs.RFC_Emisor = '" & Replace(sRFC_Filtro, "'", "''") & "'")
            End Select
          Case 2 ' --- CFDIs aplicados a reportes y acumulados
            stbComando.Append(" AND CFDIs.RFC_Receptor = '" & Replace(sRFC_Filtro, "'", "''") & "'")
          Case 3 ' --- CFDIs aplicados a reportes pendientes
            stbComando.Append(" AND CFDIs.RFC_Emisor = '" & Replace(sRFC_Filtro, "'", "''") & "'")
        End Select
      End If
    End If

    ' Closes the parenthesis opened after WHERE.
    stbComando.Append(")")

    sErrContexto = "Error al cargar los datos de los CFDIs desde la base de datos (5)"
    ' Crear el adaptador con el SQL y la conexión
    Dim dtpCFDIs As New OleDb.OleDbDataAdapter(stbComando.ToString, cnnCFDIs)

    ' Configurar acciones adicionales para conservar la llave primaria
    dtpCFDIs.MissingSchemaAction = MissingSchemaAction.AddWithKey

    ' Crear y llenar el dataset
    Dim dstCFDIs As New DataSet
    ' The primary key loaded through AddWithKey is what lets the OleDbCommandBuilder created below
    ' generate the UPDATE used by dtpCFDIs.Update.
    dtpCFDIs.Fill(dstCFDIs, "CFDIs")

    ' The builder is reused for an in-memory DataTable.Select expression. It picks payment CFDIs
    ' whose amount, currency, Trasladados, Retenciones or last update is missing, a placeholder,
    ' or older than the cutoff.
    stbComando.Clear()
    'Actualizar los CFDIs de pago
    stbComando.Append("Tipo_CFDI = 'Pago' AND (MontoTotal = 0 OR Moneda = 'XXX' OR (Trasladados Is Null OR Trasladados = '') OR (Retenciones Is Null OR Retenciones = '') OR (UltimaActualizacion Is Null OR UltimaActualizacion < #1/1/2021#))")
    sErrContexto = "Error al cargar los datos de los CFDIs desde la base de datos (6)"
    Dim drwDatos() As DataRow = dstCFDIs.Tables("CFDIs").Select(stbComando.ToString)
    For iOrden = 0 To drwDatos.Length - 1
      Dim drwCFDI As DataRow
      Dim dbCFDI_Monto As Double
      Dim sCFDI_Moneda As String
      Dim dbCFDI_TipCamb As Double
      Dim aCFDI_Traslados() As String
      Dim sCFDI_Trasladados, sCFDI_Retenciones As String
      Dim cbcActualizar As OleDb.OleDbCommandBuilder

      drwCFDI = drwDatos(iOrden)
      ' Placeholders are set before the call, and any value pfrCFDI_PagoDatos leaves unchanged is
      ' what gets written. An amount of 0 or currency 'XXX' puts the row back into this selection
      ' on the next load.
      dbCFDI_Monto = 0
      sCFDI_Moneda = "XXX"
      dbCFDI_TipCamb = 0
      ReDim aCFDI_Traslados(-1)
      sCFDI_Trasladados = "-"
      sCFDI_Retenciones = "-"

      ' The row is rewritten only when pfrCFDI_PagoDatos returns False. UltimaActualizacion gets
      ' the current time, so the row leaves the selection unless another condition still matches.
      If pfrCFDI_PagoDatos(drwCFDI!IdXML, drwCFDI!UUID_CFDI, drwCFDI!XML, dbCFDI_Monto, sCFDI_Moneda, dbCFDI_TipCamb, sCFDI_Trasladados, sCFDI_Retenciones, aCFDI_Traslados) = False Then
        'Actualizar el CFDI
        cbcActualizar = New OleDb.OleDbCommandBuilder(dtpCFDIs)
        drwCFDI.BeginEdit()
        drwCFDI!MontoTotal = dbCFDI_Monto
        drwCFDI!Moneda = sCFDI_Moneda
        drwCFDI!TipCamb = dbCFDI_TipCamb
        drwCFDI!Trasladados = sCFDI_Trasladados
        drwCFDI!Retenciones = sCFDI_Retenciones
        drwCFDI!UltimaActualizacion = Now
        drwCFDI.EndEdit()
        ' Each edited row is saved at once, and AcceptChanges then marks the DataSet unchanged so
        ' the next Update does not resend it.
        dtpCFDIs.Update(dstCFDIs, "CFDIs")
        dstCFDIs.AcceptChanges()
      End If
    Next

    sErrContexto = "Error al cargar los datos de los CFDIs desde la base de datos (7)"
    ' ReDim Preserve can resize only the last dimension, so the row index comes second and the
    ' column count stays fixed at 16. With no rows, the arrays are left as passed in and iCFDI
    ' stays 0.
    iCFDI = 0
    For Each drwDocto As DataRow In dstCFDIs.Tables("CFDIs").Rows
      sErrContexto = "Error al cargar los datos de los CFDIs desde la base de datos (7a)"
      ReDim Preserve aCFDIs(15, iCFDI)
      ReDim Preserve aEstadoCFDI(iCFDI)
      ' Columns 0 and 15 both get Tipo_CFDI here. A payment line added below is told apart by
      ' 'Ingreso' in column 0 and 'Pago' in column 15.
      aCFDIs(0, iCFDI) = drwDocto!Tipo_CFDI
      aCFDIs(1, iCFDI) = drwDocto!UUID_CFDI
      aCFDIs(2, iCFDI) = drwDocto!RFC_Emisor
      aCFDIs(3, iCFDI) = drwDocto!Emisor
      aCFDIs(4, iCFDI) = drwDocto!RFC_Receptor
      aCFDIs(5, iCFDI) = drwDocto!Receptor
      aCFDIs(6, iCFDI) = drwDocto!MontoTotal
      ' Nullable columns are copied only when present, so a null leaves the element Nothing.
      If Not IsDBNull(drwDocto!Moneda) Then aCFDIs(7, iCFDI) = drwDocto!Moneda
      If Not IsDBNull(drwDocto!TipCamb) Then aCFDIs(8, iCFDI) = drwDocto!TipCamb
      aCFDIs(9, iCFDI) = pffFecha(CDate(drwDocto!FechaCertificacion), "FT", True)
      aCFDIs(10, iCFDI) = drwDocto!Trasladados
      aCFDIs(11, iCFDI) = drwDocto!Retenciones
      ' Without boMovFormaPago, Serie and NumFact become an empty series and the number "0".
      If boMovFormaPago = True Then
        If Not IsDBNull(drwDocto!Serie) Then aCFDIs(12, iCFDI) = drwDocto!Serie
        If Not IsDBNull(drwDocto!NumFact) Then aCFDIs(13, iCFDI) = drwDocto!NumFact
      Else
        aCFDIs(12, iCFDI) = ""
        aCFDIs(13, iCFDI) = "0"
      End If

      If Not IsDBNull(drwDocto!MetodoPago) Then aCFDIs(14, iCFDI) = drwDocto!MetodoPago

      aCFDIs(15, iCFDI) = drwDocto!Tipo_CFDI
      aEstadoCFDI(iCFDI) = drwDocto!Estado

      ' A cancelled CFDI keeps its state offset by 100, so state 3 becomes 103. The < 100 check
      ' stops an already offset code from growing again.
      If drwDocto!Cancelado And aEstadoCFDI(iCFDI) < 100 Then aEstadoCFDI(iCFDI) += 100
      iCFDI += 1

      'El CFDI es de pago y se requiere cargar los datos de pago (No Montos)
      sErrContexto = "Error al cargar los datos de los CFDIs desde la base de datos (7b)"
      ' With bit 32, each payment CFDI is followed by one row per CFDIs_Pagos record linked
      ' through IdXML_Pago. UUID, amount, currency, exchange rate, Trasladados and Retenciones
      ' come from the payment record. Parties, date, series, payment method and state come from
      ' the parent CFDI.
      If (iTipoCfdi And 32) And drwDocto!Tipo_CFDI = "Pago" Then
        Dim sSQL_Pago As String = String.Format("SELECT CFDIs_Pagos.* FROM CFDIs_Pagos WHERE (IdXML_Pago = {0})", drwDocto!IdXML)
        Dim dtpPago As New OleDb.OleDbDataAdapter(sSQL_Pago, cnnCFDIs)
        dtpPago.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim dstPago As New DataSet
        dtpPago.Fill(dstPago, "CFDIs_Pagos")

        For Each drwPago As DataRow In dstPago.Tables("CFDIs_Pagos").Rows
          ReDim Preserve aCFDIs(15, iCFDI)
          ReDim Preserve aEstadoCFDI(iCFDI)
          aCFDIs(0, iCFDI) = "Ingreso"
          aCFDIs(1, iCFDI) = drwPago!UUID_Pago
          aCFDIs(2, iCFDI) = drwDocto!RFC_Emisor
          aCFDIs(3, iCFDI) = drwDocto!Emisor
          aCFDIs(4, iCFDI) = drwDocto!RFC_Receptor
          aCFDIs(5, iCFDI) = drwDocto!Receptor
          aCFDIs(6, iCFDI) = drwPago!MontoPago
          If Not IsDBNull(drwPago!Moneda) Then aCFDIs(7, iCFDI) = drwPago!Moneda
          If Not IsDBNull(drwPago!TipCamb) Then aCFDIs(8, iCFDI) = drwPago!TipCamb
          aCFDIs(9, iCFDI) = pffFecha(CDate(drwDocto!FechaCertificacion), "FT", True)
          aCFDIs(10, iCFDI) = drwPago!Trasladados
          aCFDIs(11, iCFDI) = drwPago!Retenciones
          If boMovFormaPago = True Then
            If Not IsDBNull(drwDocto!Serie) Then aCFDIs(12, iCFDI) = drwDocto!Serie
            If Not IsDBNull(drwDocto!NumFact) Then aCFDIs(13, iCFDI) = drwDocto!NumFact
          Else
            aCFDIs(12, iCFDI) = ""
            aCFDIs(13, iCFDI) = "0"
          End If

          If Not IsDBNull(drwDocto!MetodoPago) Then aCFDIs(14, iCFDI) = drwDocto!MetodoPago

          aCFDIs(15, iCFDI) = "Pago"
          aEstadoCFDI(iCFDI) = drwDocto!Estado

          If drwDocto!Cancelado And aEstadoCFDI(iCFDI) < 100 Then aEstadoCFDI(iCFDI) += 100
          iCFDI += 1
        Next
      End If
    Next
    dtpCFDIs.Dispose()
    dstCFDIs.Dispose()
    ' Success returns False; the label below is reached only through On Error.
    Return False
ErrorCarga:
    ' Appends the runtime error number and description to the step context before showing it.
    If Err.Number <> 0 Then sErrContexto = sErrContexto & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
    MsgBox(sErrContexto, MsgBoxStyle.Information, "Datos de los CFDIs")
    Return True
  End Function


  ''' <summary>
  ''' Reruns the given query, picks rows missing NumFact or MetodoPago, and fills Serie, NumFact and
  ''' MetodoPago from each row's stored XML. Each filled row is written back. It has no error
  ''' handler, so failures reach the caller's handler, and it always returns False.
  ''' </summary>
  Public Function pfrCFDIs_CargarDatosAdd(fuenteTxt As String) As Boolean
    ' Crear el adaptador con el SQL y la conexión
    Dim dtpCFDIs As New OleDb.OleDbDataAdapter(fuenteTxt, cnnCFDIs)

    ' Configurar acciones adicionales para conservar la llave primaria
    dtpCFDIs.MissingSchemaAction = MissingSchemaAction.AddWithKey

    ' Crear y llenar el dataset
    Dim dstCFDIs As New DataSet
    dtpCFDIs.Fill(dstCFDIs, "CFDIs")
    Dim sSerie, sNumFact, sMetPago As String
    sSerie = ""
    sNumFact = ""
    sMetPago = ""
    Dim aDatos() As DataRow

    ' DataTable.Select evaluates this expression in memory over the loaded rows.
    aDatos = dstCFDIs.Tables("CFDIs").Select("NumFact Is Null OR MetodoPago Is Null OR NumFact = '' OR MetodoPago = ''")

    For Each dtrDatos As DataRow In aDatos
      ' Values are written only when pfrCFDI_DatosXML_FormaPago returns False.
      If Not pfrCFDI_DatosXML_FormaPago(dtrDatos("UUID_CFDI"), sSerie, sNumFact, sMetPago, dtrDatos!XML) Then
        'Actualizar el CFDI
        Dim cbcActualizar As New OleDb.OleDbCommandBuilder(dtpCFDIs)
        dtrDatos.BeginEdit()
        ' Mid keeps at most 15, 25 and 15 characters; shorter strings are kept whole.
        dtrDatos("Serie") = Mid(sSerie, 1, 15)
        dtrDatos("NumFact") = Mid(sNumFact, 1, 25)
        dtrDatos("MetodoPago") = Mid(sMetPago, 1, 15)
        dtrDatos.EndEdit()

        ' Saved per row, then accepted so the next Update does not resend it.
        dtpCFDIs.Update(dstCFDIs, "CFDIs")
        dstCFDIs.AcceptChanges()
      End If
    Next

    dtpCFDIs.Dispose()
    dstCFDIs.Dispose()

    Return False
  End Function


  ''' <summary>
  ''' Returns in aRFC the distinct counterpart RFCs, headed by the sentinel that pfrCFDIs_Datos
  ''' treats as no filter. aRFCs gets the raw RFCs with hyphens removed. Unlike pfrCFDIs_Datos, its
  ''' state filters keep cancelled CFDIs, and it has no special or counterpart filter.
  ''' </summary>
  Public Function pfrCFDIs_Datos_RFCs(ByRef aRFC() As String, fInicio As Date, fTerminacion As Date, iEstado As Integer, iTipoDoc As Integer, iTipoCfdi As Integer, iMetodoPago As Integer, sEM_RFC As String, ByRef aRFCs As ArrayList) As Boolean
    On Error GoTo ErrorCarga
    Dim sErrContexto As String = "Error al cargar los datos de los CFDIs desde la base de datos"
    Dim stbComando As New StringBuilder

    stbComando.AppendFormat("SELECT CFDIs.* FROM CFDIs WHERE (CFDIs.FechaCertificacion >= {0} AND CFDIs.FechaCertificacion < {1}", pffFecha_Busq(fInicio, False), pffFecha_Busq(fTerminacion.AddDays(1), False))
    stbComando.Append(" AND (IsNull(CFDIs.Duplicado) OR CFDIs.Duplicado = False)")

    Select Case iEstado
      Case 1 ' --- CFDIs por aplicar
        stbComando.Append(" AND CFDIs.Estado <> 1 AND CFDIs.Estado <> 12 AND CFDIs.Estado <> 13 AND CFDIs.Estado <> 15")
      Case 2 ' --- CFDIs aplicados a reportes y acumulados
        stbComando.Append(" AND CFDIs.Estado <> 2 AND CFDIs.Estado <> 12 AND CFDIs.Estado <> 14 AND CFDIs.Estado <> 15")
      Case 3 ' --- CFDIs aplicados a reportes pendientes
        stbComando.Append(" AND CFDIs.Estado <> 3 AND CFDIs.Estado <> 13 AND CFDIs.Estado <> 14 AND CFDIs.Estado <> 15")
    End Select

    ' Without a connection no query runs. Control falls past the If into the handler, where
    ' Err.Number is 0, so only this message is shown and True is returned.
    If cnnCFDIs Is Nothing Then 'No hay conexión con la base de datos
      sErrContexto = "No existe conexión con la base de datos de los CFDIs"
    Else
      If iTipoDoc = 0 Then
        stbComando.Append(String.Format(" AND CFDIs.RFC_Emisor = '{0}'", Replace(sEM_RFC, "'", "''")))
      Else
        stbComando.Append(String.Format(" AND CFDIs.RFC_Receptor = '{0}'", Replace(sEM_RFC, "'", "''")))
      End If

      If iTipoCfdi <> 0 Then
        Dim sTiposCFDI As String
        sTiposCFDI = ""
        If (iTipoCfdi And 1) <> 0 Then 'cfdi tipo ingreso
          sTiposCFDI = "'Ingreso'"
        End If

        If (iTipoCfdi And 2) <> 0 Then 'cfdi tipo egreso
          sTiposCFDI &= If(sTiposCFDI = "", "", ", ") & "'Egreso'"
        End If
        If (iTipoCfdi And 4) <> 0 Then 'cfdi tipo pago
          sTiposCFDI &= If(sTiposCFDI = "", "", ", ") & "'Pago'"
        End If
        If (iTipoCfdi And 32) <> 0 Then 'cfdi tipo pago (Complemento de Pagos)
          sTiposCFDI &= If(sTiposCFDI = "", "", ", ") & "'Pago'"
        End If
        If (iTipoCfdi And 8) <> 0 Then 'cfdi tipo nómina
          sTiposCFDI &= If(sTiposCFDI = "", "", ", ") & "'Nómina'"
        End If
        If (iTipoCfdi And 16) <> 0 Then 'cfdi tipo traslado
          sTiposCFDI &= If(sTiposCFDI = "", "", ", ") & "'Traslado'"
        End If

        stbComando.Append(String.Format(" AND Tipo_CFDI In ({0})", sTiposCFDI))
      End If

      ' The backfill runs only when a payment-method filter is requested, on the query closed
      ' before that filter is added.
      If iMetodoPago <> 0 Then
        pfrCFDIs_CargarDatosAdd(stbComando.ToString & ")")

        If iMetodoPago = 1 Then 'Forma de pago definida y que no es pago en una sola exhibición
          stbComando.Append(" AND MetodoPago <> '99' AND Not IsNull(MetodoPago)")
        ElseIf iMetodoPago = 2 Then 'Pago en sola exhibición
          stbComando.Append(" AND MetodoPago = '99'")
        End If

      End If

      ' Closes the WHERE parenthesis; ordering by issuer, then receiver, sets the order in which
      ' RFCs first enter the lists.
      stbComando.Append(") ORDER BY CFDIs.RFC_Emisor, CFDIs.RFC_Receptor")

      ' Crear el adaptador con el SQL y la conexión
      Dim dtpCFDIs As New OleDb.OleDbDataAdapter(stbComando.ToString, cnnCFDIs)

      ' Configurar acciones adicionales para conservar la llave primaria
      dtpCFDIs.MissingSchemaAction = MissingSchemaAction.AddWithKey

      ' Crear y llenar el dataset
      Dim dstCFDIs As New DataSet
      dtpCFDIs.Fill(dstCFDIs, "CFDIs")
      Dim aListaRFCs As New ArrayList 'Lista de RFCs a devolver
      aRFCs = New ArrayList 'Lista de RFCs Original del CFDI
      aListaRFCs.Add("--- Todos los RFC ---")

      For Each drwDocto As DataRow In dstCFDIs.Tables("CFDIs").Rows
        Dim sDoctoRFC_CFDI As String
        Dim sDoctoRFC As String
        sDoctoRFC_CFDI = ""
        sDoctoRFC = ""
        ' The counterpart is the receiver when iTipoDoc is 0 and the issuer otherwise.
        If iTipoDoc = 0 Then
          sDoctoRFC_CFDI = drwDocto.Item("RFC_Receptor")
        Else
          sDoctoRFC_CFDI = drwDocto.Item("RFC_Emisor")
        End If

        ' aRFC gets CS_RFC's result, or the raw RFC when that is empty, while aRFCs gets the raw
        ' RFC stripped by CS_QuitarGuiones. Contains keeps both lists free of duplicates.
        sDoctoRFC = CS_RFC(sDoctoRFC_CFDI)
        If sDoctoRFC = "" Then sDoctoRFC = sDoctoRFC_CFDI

        If InStr(sDoctoRFC_CFDI, "-", CompareMethod.Text) > 0 Then
          sDoctoRFC_CFDI = CS_QuitarGuiones(sDoctoRFC_CFDI)
        End If

        If aListaRFCs.Contains(sDoctoRFC) = False Then aListaRFCs.Add(sDoctoRFC)
        If aRFCs.Contains(sDoctoRFC_CFDI) = False Then aRFCs.Add(sDoctoRFC_CFDI)

        ' With a type filter, the receiver is added too, so received documents contribute both
        ' parties. For iTipoDoc 0 this repeats the receiver, and Contains drops it.
        If iTipoCfdi <> 0 Then
          sDoctoRFC_CFDI = drwDocto.Item("RFC_Receptor")
          sDoctoRFC = CS_RFC(sDoctoRFC_CFDI)
          If sDoctoRFC = "" Then sDoctoRFC = sDoctoRFC_CFDI

          If InStr(sDoctoRFC_CFDI, "-", CompareMethod.Text) > 0 Then
            sDoctoRFC_CFDI = CS_QuitarGuiones(sDoctoRFC_CFDI)
          End If

          If aListaRFCs.Contains(sDoctoRFC) = False Then aListaRFCs.Add(sDoctoRFC)
          If aRFCs.Contains(sDoctoRFC_CFDI) = False Then aRFCs.Add(sDoctoRFC_CFDI)
        End If
      Next

      dtpCFDIs.Dispose()
      dstCFDIs.Dispose()

      ' The list always holds at least the sentinel, so aRFC gets one or more elements.
      ReDim aRFC(aListaRFCs.Count - 1)
      aListaRFCs.CopyTo(aRFC)
      aListaRFCs = Nothing
      Return False
    End If

ErrorCarga:
    If Err.Number <> 0 Then sErrContexto = sErrContexto & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
    MsgBox(sErrContexto, MsgBoxStyle.Information, "Datos de los CFDIs")
    Return True
  End Function

  ''' <summary>
  ''' Marks as cancelled every CFDI whose UUID is in aCFDI, binding each UUID as a parameter of an
  ''' IN list.
  ''' </summary>
  Public Function pfrCFDI_Canceladas(ByVal aCFDI() As String) As Boolean
    On Error GoTo ErrorActulizarCuentas
    Dim sErrContexto As String = "Error al actualizar el estado de los CFDIs"
    ' One ? marker per UUID; OLE DB parameters are positional, so they are added below in the
    ' order of aCFDI.
    Dim aMarcas(aCFDI.Length - 1) As String
    For iMarca As Integer = 0 To aCFDI.Length - 1
      aMarcas(iMarca) = "?"
    Next
    Dim sSQL As String = "SELECT CFDIs.* FROM CFDIs WHERE (CFDIs.UUID_CFDI In(" & Join(aMarcas, ", ") & "))"
    Dim cmdListado As New OleDb.OleDbDataAdapter(sSQL, cnnCFDIs)
    For Each sUUID As String In aCFDI
      ' Entries may arrive quoted as SQL literals, so the quotes are stripped and doubled quotes
      ' undone before binding. For example, 'AB''C' becomes AB'C.
      Dim sValor As String = Trim(sUUID)
      If sValor.Length >= 2 AndAlso sValor.StartsWith("'") AndAlso sValor.EndsWith("'") Then
        sValor = Replace(sValor.Substring(1, sValor.Length - 2), "''", "'")
      End If
      cmdListado.SelectCommand.Parameters.AddWithValue("?", sValor)
    Next

    cmdListado.MissingSchemaAction = MissingSchemaAction.AddWithKey
    Dim dstCtaAfectada As New DataSet
    cmdListado.Fill(dstCtaAfectada, "CFDIs")

    'Para cada uno de los CFDIs selecciona, modificar su estado
    For Each dtrCFDI As DataRow In dstCtaAfectada.Tables("CFDIs").Rows
      Dim cbActualizarCtas As OleDb.OleDbCommandBuilder
      cbActualizarCtas = New OleDb.OleDbCommandBuilder(cmdListado)
      dtrCFDI.BeginEdit()
      ' -1 is the numeric True of VB and Access, the value that makes pfrCFDIs_Datos offset the
      ' row's state by 100.
      dtrCFDI!Cancelado = -1
      dtrCFDI.EndEdit()
      ' Each row is saved and accepted at once, as in the loaders.
      cmdListado.Update(dstCtaAfectada, "CFDIs")
      dstCtaAfectada.AcceptChanges()
    Next

    cmdListado.Dispose()
    dstCtaAfectada.Dispose()
    Return False
ErrorActulizarCuentas:
    If Err.Number <> 0 Then sErrContexto = sErrContexto & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
    MsgBox(sErrContexto, MsgBoxStyle.Information, "Datos del Catalogo de Cuentas")
    Return True
  End Function
#End Region
End Module

' Reads accounting vouchers (pólizas), their movements and the electronic-invoice documents
' attached to them from the shared OleDb connection cnnEMA, through SQL assembled as strings. One
' function merges rows from three tables into a single array of Pol_XML_Compl records. The others
' fill a DataSet or a ComboBox. Every function returns False on success and True after showing the
' error in a message box, so callers must test for True. Filter arguments are raw SQL conditions
' spliced into a WHERE clause.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports ACE_Comun
Imports System.Collections.Generic

Partial Module modEMA
    '----------------------------------------------------------------------------
    '----------------------- Facturación electrónica ----------------------------
    '----------------------------------------------------------------------------
    Public Function pfrPol_XML_Compl(ByRef aPol_XML_Compl() As Pol_XML_Compl, ByVal IdPoliza As Long, ByVal IdMovPoliza As Long, ByRef iCantMov As Integer) As Boolean
        'Cargar los datos de los CFDI relacionados con Pólizas
        On Error GoTo L_ERR
        Dim sSql As String, dRsMov As DataSet, adpRs As OleDbDataAdapter, iInd As Integer, iFila As Integer
        ' stMsg is reassigned before each stage so the message box names the stage where the
        ' failure occurred.
        Dim bSalir As Boolean = False, stMsg As String = "Error al abrir datos de los CFDIs de las Pólizas", oMov As Pol_XML_Compl
        Dim dRegMov As DataRow
        ' Reset first so an early failure leaves the caller a count of zero rather than a stale
        ' value.
        iCantMov = 0

        sSql = "SELECT Poliza_CFDI.* FROM Poliza_CFDI INNER JOIN Poliza_Movimiento ON Poliza_CFDI.IdPoliza = Poliza_Movimiento.IdPoliza"
        ' A movement either points at one CFDI through IdMovCFDI or carries -1. In the second case
        ' the OR branch matches every CFDI of the póliza, so all of them are returned for that
        ' movement.
        sSql = sSql & " WHERE (((Poliza_Movimiento.IdMovPoliza = " & IdMovPoliza & " AND Poliza_CFDI.IdMovCFDI = Poliza_Movimiento.IdMovCFDI) OR (Poliza_Movimiento.IdMovPoliza = " & IdMovPoliza & " AND Poliza_Movimiento.IdMovCFDI = -1))"
        sSql = sSql & " AND Poliza_CFDI.IdPoliza = " & IdPoliza & ")"
        adpRs = New OleDbDataAdapter(sSql, cnnEMA)
        'Para agregar la llave primaria al DataSet
        adpRs.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dRsMov = New DataSet
        adpRs.Fill(dRsMov, "Poliza_CFDI")

        stMsg = "Error al cargar datos de los CFDIs de las Pólizas"
        iInd = 0
        ' iCantMov is the running total and iInd the next free index. Each later group grows the
        ' array to iCantMov and writes from iInd, then moves iInd up to the new total.
        iCantMov = dRsMov.Tables("Poliza_CFDI").Rows.Count
        If iCantMov > 0 Then
            ' The array is sized exactly to the CFDI rows, so the loop below fills indexes 0 to
            ' iCantMov-1 with iInd still 0.
            ReDim aPol_XML_Compl(iCantMov - 1)
            For iFila = 0 To dRsMov.Tables("Poliza_CFDI").Rows.Count - 1
                dRegMov = dRsMov.Tables("Poliza_CFDI").Rows(iFila)
                ' CFDI rows carry no bank data, so the six bank and account arguments are "-". The
                ' UUID is passed where the complement types pass a document number.
                aPol_XML_Compl(iInd + iFila) = New Pol_XML_Compl(dRegMov("IdMovCFDI"), "CN", "", "Comprobantes CFDI de origen nacional", dRegMov("UUID_CFDI"), CStr(dRegMov("RFC")), CStr(dRegMov("Emisor")), CDate(dRegMov("FechaCertificacion")),
                                                                CDbl(dRegMov("MontoTotal")), CStr(dRegMov("Moneda")), CDbl(dRegMov("TipCamb")), "-", "-", "-", "-", "-", "-")
            Next
            iInd = iCantMov
        Else
            ' Leaves a single unfilled slot so later ReDim Preserve calls have an array to resize.
            ' The first complement group then grows it from 0 to the needed size and overwrites
            ' that slot.
            ReDim aPol_XML_Compl(0)
        End If
        adpRs.Dispose()
        dRsMov.Dispose()

        stMsg = "Error al abrir datos de los Complementos de las Pólizas"
        ' Invoice complements are linked through the movement's IdMovComplFA, so a movement sees
        ' only complements whose IdMov equals that value.
        sSql = "SELECT Poliza_Complemento_Fact.* FROM Poliza_Complemento_Fact INNER JOIN Poliza_Movimiento ON Poliza_Complemento_Fact.IdMov = Poliza_Movimiento.IdMovComplFA"
        sSql = sSql & " WHERE (Poliza_Movimiento.IdMovPoliza = " & IdMovPoliza & " AND Poliza_Complemento_Fact.IdPoliza = " & IdPoliza & ")"
        adpRs = New OleDbDataAdapter(sSql, cnnEMA)
        'Para agregar la llave primaria al DataSet
        adpRs.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dRsMov = New DataSet
        adpRs.Fill(dRsMov, "Poliza_Complemento_Fact")

        Dim iCantReg As Integer
        If dRsMov.Tables("Poliza_Complemento_Fact").Rows.Count > 0 Then
            Dim drMov() As DataRow, sXML As String

            stMsg = "Error al cargar los datos de los Complementos de las Pólizas, Comprobantes CFD/CBB de origen nacional"
            sSql = "TipoCompl = 'CO'"
            ' DataTable.Select filters the rows already loaded in memory, so CO and CE come from
            ' one query without a second database trip.
            drMov = dRsMov.Tables("Poliza_Complemento_Fact").Select(sSql)
            If drMov IsNot Nothing And drMov.Length > 0 Then
                iCantMov = iCantMov + drMov.Length

                ' Example: 2 CFDI rows and 1 CO row give iCantMov 3. The array grows to indexes 0
                ' to 2 keeping the CFDI entries, and the CO entry is written at iInd 2.
                ReDim Preserve aPol_XML_Compl(0 To iCantMov - 1)
                iCantReg = drMov.Length - 1
                For iFila = 0 To iCantReg
                    sXML = drMov(iFila)("Serie")
                    ' The displayed document is Serie, a hyphen and NumDoc. Serie "A" with NumDoc
                    ' "15" gives "A-15", and an empty Serie gives just "15".
                    If sXML <> "" Then sXML = sXML & "-"
                    sXML = sXML & drMov(iFila)("NumDoc")
                    aPol_XML_Compl(iInd + iFila) = New Pol_XML_Compl(drMov(iFila)("IdMov"), "CO", drMov(iFila)("Serie"), "Comprobantes CFD/CBB de origen nacional", sXML, CStr(drMov(iFila)("RFC")), CStr(drMov(iFila)("Benef")), CDate(drMov(iFila)("Fecha")),
                                                                    CDbl(drMov(iFila)("MontoTotal")), CStr(drMov(iFila)("Moneda")), CDbl(drMov(iFila)("TipCamb")), "-", "-", "-", "-", "-", "-")
                Next
                iInd = iCantMov
            End If

            stMsg = "Error al cargar los datos de los Complementos de las Pólizas, Comprobantes de origen extranjero"
            sSql = "TipoCompl = 'CE'"
            drMov = dRsMov.Tables("Poliza_Complemento_Fact").Select(sSql)
            If drMov IsNot Nothing And drMov.Length > 0 Then
                iCantMov = iCantMov + drMov.Length

                ReDim Preserve aPol_XML_Compl(0 To iCantMov - 1)
                iCantReg = drMov.Length - 1
                For iFila = 0 To iCantReg
                    ' Foreign vouchers have no series, so an empty series is passed and NumDoc
                    ' alone identifies the document.
                    aPol_XML_Compl(iInd + iFila) = New Pol_XML_Compl(drMov(iFila)("IdMov"), "CE", "", "Comprobantes de origen extranjero", drMov(iFila)("NumDoc"), CStr(drMov(iFila)("RFC")), CStr(drMov(iFila)("Benef")), CDate(drMov(iFila)("Fecha")),
                                                                    CDbl(drMov(iFila)("MontoTotal")), CStr(drMov(iFila)("Moneda")), CDbl(drMov(iFila)("TipCamb")), "-", "-", "-", "-", "-", "-")
                Next
                iInd = iCantMov
            End If
        End If
        adpRs.Dispose()
        dRsMov.Dispose()

        stMsg = "Error al abrir datos de los Complementos de las Pólizas"
        ' Payment complements come from a separate table linked through IdMovComplPA and are
        ' appended after all invoice complements.
        sSql = "SELECT Poliza_Complemento_Pago.* FROM Poliza_Complemento_Pago INNER JOIN Poliza_Movimiento ON Poliza_Complemento_Pago.IdMov = Poliza_Movimiento.IdMovComplPA"
        sSql = sSql & " WHERE (Poliza_Movimiento.IdMovPoliza = " & IdMovPoliza & " AND Poliza_Complemento_Pago.IdPoliza = " & IdPoliza & ")"
        adpRs = New OleDbDataAdapter(sSql, cnnEMA)
        'Para agregar la llave primaria al DataSet
        adpRs.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dRsMov = New DataSet
        adpRs.Fill(dRsMov, "Poliza_Complemento_Pago")

        If dRsMov.Tables("Poliza_Complemento_Pago").Rows.Count > 0 Then
            Dim drMov() As DataRow

            stMsg = "Error al cargar los datos de los Complementos de las Pólizas, Complemento de Cheques"
            sSql = "TipoCompl = 'CH'"
            drMov = dRsMov.Tables("Poliza_Complemento_Pago").Select(sSql)
            If drMov IsNot Nothing And drMov.Length > 0 Then
                iCantMov = iCantMov + drMov.Length

                ReDim Preserve aPol_XML_Compl(0 To iCantMov - 1)
                iCantReg = drMov.Length - 1
                For iFila = 0 To iCantReg
                    ' Cheques fill only the issuing bank (domestic and foreign) and the source
                    ' account. The three destination fields stay "-".
                    aPol_XML_Compl(iInd + iFila) = New Pol_XML_Compl(drMov(iFila)("IdMov"), "CH", "", "Complemento de Cheques", drMov(iFila)("NumDoc"), CStr(drMov(iFila)("RFC")), CStr(drMov(iFila)("Benef")), CDate(drMov(iFila)("Fecha")),
                                                                    CDbl(drMov(iFila)("MontoTotal")), CStr(drMov(iFila)("Moneda")), CDbl(drMov(iFila)("TipCamb")), CStr(drMov(iFila)("BanEmisNal")), CStr(drMov(iFila)("BanEmisExt")), CStr(drMov(iFila)("CtaOri")), "-", "-", "-")
                Next
                iInd = iCantMov
            End If

            stMsg = "Error al cargar los datos de los Complementos de las Pólizas, Complemento de Transferencias bancarias"
            sSql = "TipoCompl = 'TR'"
            drMov = dRsMov.Tables("Poliza_Complemento_Pago").Select(sSql)
            If drMov IsNot Nothing And drMov.Length > 0 Then
                iCantMov = iCantMov + drMov.Length

                ReDim Preserve aPol_XML_Compl(0 To iCantMov - 1)
                iCantReg = drMov.Length - 1
                For iFila = 0 To iCantReg
                    ' Transfers are the only type that fill all six bank and account fields,
                    ' origin and destination.
                    aPol_XML_Compl(iInd + iFila) = New Pol_XML_Compl(drMov(iFila)("IdMov"), "TR", "", "Complemento de Transferencias bancarias", drMov(iFila)("NumDoc"), CStr(drMov(iFila)("RFC")), CStr(drMov(iFila)("Benef")), CDate(drMov(iFila)("Fecha")),
                                                                    CDbl(drMov(iFila)("MontoTotal")), CStr(drMov(iFila)("Moneda")), CDbl(drMov(iFila)("TipCamb")), CStr(drMov(iFila)("BanEmisNal")), CStr(drMov(iFila)("BanEmisExt")), CStr(drMov(iFila)("CtaOri")), CStr(drMov(iFila)("BancoDestNal")), CStr(drMov(iFila)("BancoDestExt")), CStr(drMov(iFila)("CtaDest")))
                Next
                iInd = iCantMov
            End If

            stMsg = "Error al cargar los datos de los Complementos de las Pólizas, Complemento de Otros métodos de pago de la transacción"
            sSql = "TipoCompl = 'OM'"
            drMov = dRsMov.Tables("Poliza_Complemento_Pago").Select(sSql)
            If drMov IsNot Nothing And drMov.Length > 0 Then
                iCantMov = iCantMov + drMov.Length

                ReDim Preserve aPol_XML_Compl(0 To iCantMov - 1)
                iCantReg = drMov.Length - 1
                For iFila = 0 To iCantReg
                    ' Other payment methods keep Serie like CO but pass NumDoc alone as the
                    ' document text, with no series prefix.
                    aPol_XML_Compl(iInd + iFila) = New Pol_XML_Compl(drMov(iFila)("IdMov"), "OM", drMov(iFila)("Serie"), "Complemento de Otros métodos de pago de la transacción", CStr(drMov(iFila)("NumDoc")), CStr(drMov(iFila)("RFC")), CStr(drMov(iFila)("Benef")), CDate(drMov(iFila)("Fecha")),
                                                                    CDbl(drMov(iFila)("MontoTotal")), CStr(drMov(iFila)("Moneda")), CDbl(drMov(iFila)("TipCamb")), "-", "-", "-", "-", "-", "-")
                Next
                iInd = iCantMov
            End If
        End If
        adpRs.Dispose()
        dRsMov.Dispose()
        adpRs = Nothing : dRsMov = Nothing

        ' False signals success under the module's convention that True means an error was already
        ' shown.
        Return False

L_ERR:
        ' Err.Number is appended only when set, so the message keeps the stage text from stMsg
        ' plus the provider's error code and description.
        If Err.Number <> 0 Then stMsg = stMsg & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        MsgBox(stMsg, vbInformation + vbOKOnly, "Datos de las Pólizas")
        Return True
        Resume
    End Function

    '----------------------------------------------------------------------------
    '----------------------------- Pólizas --------------------------------------
    '----------------------------------------------------------------------------
    Public Function pfrPol_cbPoliza_DataSet(ByRef dsPol As DataSet, ByVal sFiltro As String) As Boolean
        'Regresa los datos para listar las Pólizas
        On Error GoTo L_ERR
        Dim sSql As String, stMsg As String = "Error al verificar datos de las Pólizas"
        Dim adpRs As OleDbDataAdapter

        ' Access-style & concatenation builds a label such as the type, then " Mes 3 Póliza 12",
        ' from the type name, month and voucher number.
        sSql = "SELECT Poliza.IdPoliza, Poliza_Tipos.Tipo & ' Mes ' & Poliza.Mes & ' Póliza ' & Poliza.NumPoliza AS Poliza"
        sSql = sSql & " FROM Poliza INNER JOIN Poliza_Tipos ON Poliza.TipoPoliza = Poliza_Tipos.TipoPoliza"
        ' sFiltro is inserted verbatim inside parentheses, so it must be a valid condition over
        ' the Poliza and Poliza_Tipos columns.
        If sFiltro <> "" Then sSql = sSql & " WHERE (" & sFiltro & ")"
        ' Sorting by period, type and number keeps vouchers in chronological order and groups them
        ' by type within each period.
        sSql = sSql & " ORDER BY Poliza.Periodo, Poliza.TipoPoliza, Poliza.NumPoliza"
        adpRs = New OleDbDataAdapter(sSql, cnnEMA)
        'Para agregar la llave primaria al DataSet
        adpRs.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' dsPol is replaced by a new DataSet, so whatever the caller passed in is discarded and
        ' not merged.
        dsPol = New DataSet
        adpRs.Fill(dsPol, "Poliza")
        Return False

L_ERR:
        If Err.Number <> 0 Then stMsg = stMsg & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        MsgBox(stMsg, vbInformation + vbOKOnly, "Datos de las Pólizas")
        Return True
    End Function

    ''' <summary>
    ''' Loads vouchers into cbPoliza as ComboListLong items. The selected value is IdPoliza and the
    ''' text joins type, formatted month and voucher number.
    ''' </summary>
    Public Function pfrPol_Polizas(ByRef cbPoliza As ComboBox, ByVal sFiltro As String) As Boolean
        'Abrir la lista de las Pólizas
        On Error GoTo L_ERR
        Dim oPoliza As ComboListLong, aRegCbo As List(Of ComboListLong) = New List(Of ComboListLong)
        Dim stMsg As String = "Error al verificar datos de las Pólizas", sSql As String
        Dim adpRs As OleDbDataAdapter, dRsPoliza As DataSet, dRegPol As DataRow

        ' FechaPoliza is selected only to build the display text through pffFecha. The month is
        ' taken from the date here instead of from the Mes column.
        sSql = "SELECT Poliza.IdPoliza, Poliza_Tipos.Tipo, 'Póliza ' & Poliza.NumPoliza AS Poliza, Poliza.FechaPoliza"
        sSql = sSql & " FROM Poliza INNER JOIN Poliza_Tipos ON Poliza.TipoPoliza = Poliza_Tipos.TipoPoliza"
        If sFiltro <> "" Then sSql = sSql & " WHERE (" & sFiltro & ")"
        sSql = sSql & " ORDER BY Poliza.Periodo, Poliza.TipoPoliza, Poliza.NumPoliza"
        adpRs = New OleDbDataAdapter(sSql, cnnEMA)
        'Para agregar la llave primaria al DataSet
        adpRs.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dRsPoliza = New DataSet
        adpRs.Fill(dRsPoliza, "Poliza")

        ' Each row becomes a new item copied into a plain list, so the combo stays bound to
        ' aRegCbo after the DataSet is disposed.
        For Each dRegPol In dRsPoliza.Tables("Poliza").Rows
            oPoliza = New ComboListLong
            oPoliza.id = dRegPol("IdPoliza")
            oPoliza.nombre = dRegPol("Tipo") & " " & pffFecha(dRegPol("FechaPoliza"), "Mes", True) & ", " & dRegPol("Poliza")
            aRegCbo.Add(oPoliza)
        Next
        adpRs.Dispose() : dRsPoliza.Dispose()
        adpRs = Nothing : dRsPoliza = Nothing

        ' DisplayMember and ValueMember must match the ComboListLong member names "nombre" and
        ' "id". They are set both before and after DataSource is assigned.
        cbPoliza.DisplayMember = "nombre"
        cbPoliza.ValueMember = "id"
        cbPoliza.DataSource = aRegCbo
        cbPoliza.DisplayMember = "nombre"
        cbPoliza.ValueMember = "id"
        cbPoliza.Visible = True
        Return False

L_ERR:
        ' This handler shows its own fixed text instead of stMsg, so the message does not say
        ' which step failed.
        MsgBox("Error al verificar los períodos" & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description, vbInformation + vbOKOnly, "Períodos de las Pólizas")
        Return True
        Resume
    End Function

    '----------------------------------------------------------------------------
    ' Movimientos de las Pólizas
    '----------------------------------------------------------------------------
    Public Function pfrPolMov_DataSet(ByRef adapterPolMov As OleDbDataAdapter, ByRef dsPolMov As DataSet, ByVal sFiltro As String) As Boolean
        'Regresa los datos para listar los Movimientos de las Pólizas
        On Error GoTo L_ERR
        Dim sSql As String, stMsg As String = "Error al verificar datos de los Movimientos de las Pólizas"

        'Obtener los datos de los Movimientos de las Pólizas
        sSql = "SELECT * FROM Poliza_Movimiento"
        If sFiltro <> "" Then sSql = sSql & " WHERE (" & sFiltro & ")"
        ' Ordering by IdMovPoliza returns movements in key order. The variants below have no ORDER
        ' BY and give rows in whatever order the provider returns.
        sSql = sSql & " ORDER BY Poliza_Movimiento.IdMovPoliza"
        adapterPolMov = New OleDbDataAdapter(sSql, cnnEMA)
        'Para agregar la llave primaria al DataSet
        adapterPolMov.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsPolMov = New DataSet
        adapterPolMov.Fill(dsPolMov, "Poliza_Movimiento")

        Return False

L_ERR:
        If Err.Number <> 0 Then stMsg = stMsg & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        MsgBox(stMsg, vbInformation + vbOKOnly, "Datos de los Movimientos de las Pólizas")
        Return True
    End Function

    ''' <summary>
    ''' Same as pfrPolMov_DataSet but adds the account's parent (SubCtaDe) and whether it is
    ''' Afectable, for checking the account of each movement.
    ''' </summary>
    Public Function pfrPolMovCC_DataSet(ByRef adapterPolMov As OleDbDataAdapter, ByRef dsPolMov As DataSet, ByVal sFiltro As String) As Boolean
        'Regresa los datos para listar los Movimientos de las Pólizas, también los datos del Plan de cuentas
        On Error GoTo L_ERR
        Dim sSql As String, stMsg As String = "Error al verificar datos de los Movimientos de las Pólizas"

        'Obtener los datos de los Movimientos de las Pólizas
        sSql = "SELECT Poliza_Movimiento.*, Catalogo_Cuentas.SubCtaDe, Catalogo_Cuentas.Afectable"
        ' The LEFT JOIN keeps movements whose IdCta has no catalog row. Those rows get null
        ' SubCtaDe and Afectable, which readers must handle.
        sSql = sSql & " FROM Poliza_Movimiento LEFT JOIN Catalogo_Cuentas On Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta"
        If sFiltro <> "" Then sSql = sSql & " WHERE (" & sFiltro & ")"
        adapterPolMov = New OleDbDataAdapter(sSql, cnnEMA)
        'Para agregar la llave primaria al DataSet
        adapterPolMov.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsPolMov = New DataSet
        adapterPolMov.Fill(dsPolMov, "Poliza_Movimiento")

        Return False

L_ERR:
        If Err.Number <> 0 Then stMsg = stMsg & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        MsgBox(stMsg, vbInformation + vbOKOnly, "Datos de los Movimientos de las Pólizas")
        Return True
    End Function

    ''' <summary>
    ''' Variant for trial balances that brings the account number and name next to each movement
    ''' instead of the hierarchy columns.
    ''' </summary>
    Public Function pfrPolMovCC_DataSet2(ByRef adapterPolMov As OleDbDataAdapter, ByRef dsPolMov As DataSet, ByVal sFiltro As String) As Boolean
        'Regresa los datos para listar las Balanzas de Comprobación. También los datos del Plan de cuentas
        On Error GoTo L_ERR
        Dim sSql As String, stMsg As String = "Error al verificar datos de los Movimientos de las Pólizas"

        'Obtener los datos de los Movimientos de las Pólizas
        sSql = "SELECT Poliza_Movimiento.*, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"
        sSql = sSql & " FROM Poliza_Movimiento LEFT JOIN Catalogo_Cuentas On Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta"
        If sFiltro <> "" Then sSql = sSql & " WHERE (" & sFiltro & ")"
        adapterPolMov = New OleDbDataAdapter(sSql, cnnEMA)
        'Para agregar la llave primaria al DataSet
        adapterPolMov.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsPolMov = New DataSet
        adapterPolMov.Fill(dsPolMov, "Poliza_Movimiento")

        Return False

L_ERR:
        If Err.Number <> 0 Then stMsg = stMsg & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        MsgBox(stMsg, vbInformation + vbOKOnly, "Datos de los Movimientos de las Pólizas")
        Return True
    End Function

    ''' <summary>
    ''' Same as the trial balance variant plus CtaEspecial, the account flag used when the balance
    ''' is produced as XML.
    ''' </summary>
    Public Function pfrPolMovCC_DataSet3(ByRef adapterPolMov As OleDbDataAdapter, ByRef dsPolMov As DataSet, ByVal sFiltro As String) As Boolean
        'Regresa los datos para listar las Balanzas de Comprobación en formato XML. También los datos del Plan de cuentas
        On Error GoTo L_ERR
        Dim sSql As String, stMsg As String = "Error al verificar datos de los Movimientos de las Pólizas"

        'Obtener los datos de los Movimientos de las Pólizas
        sSql = "SELECT Poliza_Movimiento.*, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.CtaEspecial"
        sSql = sSql & " FROM Poliza_Movimiento LEFT JOIN Catalogo_Cuentas On Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta"
        If sFiltro <> "" Then sSql = sSql & " WHERE (" & sFiltro & ")"
        adapterPolMov = New OleDbDataAdapter(sSql, cnnEMA)
        'Para agregar la llave primaria al DataSet
        adapterPolMov.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsPolMov = New DataSet
        adapterPolMov.Fill(dsPolMov, "Poliza_Movimiento")

        Return False

L_ERR:
        If Err.Number <> 0 Then stMsg = stMsg & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        MsgBox(stMsg, vbInformation + vbOKOnly, "Datos de los Movimientos de las Pólizas")
        Return True
    End Function

    ''' <summary>
    ''' Returns movements with account data and the related CFDI UUID. When sUUID is not empty, only
    ''' movements linked to that UUID are kept. The adapter stays local here, so the caller receives
    ''' only the DataSet.
    ''' </summary>
    Public Function pfrPolMovCC_DataSet4(ByRef dsPolMov As DataSet, ByVal sFiltro As String, ByVal sUUID As String) As Boolean
        'Regresa los datos para listar los Movimientos de las Pólizas, también los datos del Plan de cuentas
        On Error GoTo L_ERR
        Dim sSql As String, stMsg As String = "Error al verificar datos de los Movimientos de las Pólizas"

        'Obtener los datos de los Movimientos de las Pólizas
        sSql = "SELECT Poliza_Movimiento.*, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.CtaEspecial, Poliza_CFDI.UUID_CFDI"
        sSql = sSql & " FROM (Poliza_Movimiento LEFT JOIN Catalogo_Cuentas On Poliza_Movimiento.IdCta = Catalogo_Cuentas.IdCta)"
        If sUUID <> "" Then
            ' The UUID is filtered in a subquery so the INNER JOIN only sees matching CFDI rows. A
            ' movement qualifies through its IdMovCFDI or through the CFDI's own IdMovPoliza.
            sSql = sSql & " INNER JOIN (SELECT * FROM Poliza_CFDI WHERE (Poliza_CFDI.UUID_CFDI = ?)) AS Poliza_CFDI ON (Poliza_CFDI.IdMovCFDI = Poliza_Movimiento.IdMovCFDI"
            sSql = sSql & " Or Poliza_CFDI.IdMovPoliza = Poliza_Movimiento.IdMovPoliza)"
        Else
            ' Without a UUID the LEFT JOIN keeps every movement, and UUID_CFDI is null where none
            ' is linked. A movement matching several CFDI rows appears once per match.
            sSql = sSql & " LEFT JOIN Poliza_CFDI ON (Poliza_CFDI.IdMovCFDI = Poliza_Movimiento.IdMovCFDI"
            sSql = sSql & " Or Poliza_CFDI.IdMovPoliza = Poliza_Movimiento.IdMovPoliza)"
        End If

        If sFiltro <> "" Then sSql = sSql & " WHERE (" & sFiltro & ")"
        Dim adapterPolMov As OleDbDataAdapter = New OleDbDataAdapter(sSql, cnnEMA)
        ' OleDb binds parameters by position, not by name, so this single value fills the one ? in
        ' the subquery. Any values in sFiltro must therefore be literal text.
        If sUUID <> "" Then adapterPolMov.SelectCommand.Parameters.AddWithValue("@UUID_CFDI", sUUID)
        'Para agregar la llave primaria al DataSet
        adapterPolMov.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsPolMov = New DataSet
        ' Fill runs the combined statement once. On failure control jumps to L_ERR, and dsPolMov
        ' may already hold the new empty DataSet.
        adapterPolMov.Fill(dsPolMov, "Poliza_Movimiento")

        Return False

L_ERR:
        If Err.Number <> 0 Then stMsg = stMsg & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        MsgBox(stMsg, vbInformation + vbOKOnly, "Datos de los Movimientos de las Pólizas")
        Return True
    End Function

End Module

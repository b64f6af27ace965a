Option Compare Text

Partial Module modCatalogosSAT
    ''' <summary>
    ''' Works in two phases on the module's connection cnnEMA. The first phase walks a fixed list of
    ''' catalog rows by index. It builds each INSERT from a value string and adds only the rows
    ''' whose CodAgrup is missing from the version 1.2 snapshot. The second phase joins Catalogo_SAT
    ''' to Catalogo_Cuentas on the old code and writes the new code into each matching account. The
    ''' phases must run in this order, because the join can only move accounts onto catalog rows
    ''' that exist when it runs.
    ''' </summary>
    Public Function pfrSAT_CatalogoCuentas_120() As Boolean
        ' Base text of the error message; the handler appends the error number and description to
        ' it.
        Dim strError As String = "Error al verificar datos del Catalogo de Cuentas SAT"

        ' Any runtime error jumps to Error_Handler. Each insert and update runs as its own command
        ' with no transaction here, so rows written before the error stay written and the
        ' remaining rows are not processed.
        On Error GoTo Error_Handler
        ' The set of existing version 1.2 rows is read once, before the loop. The inserts below
        ' are not added to it, so it only blocks codes stored before this run. A code listed under
        ' two Case numbers would be inserted twice.
        Dim strSqlQuery As String = "SELECT Catalogo_SAT.* FROM Catalogo_SAT WHERE (Version = 1.2)"
        ' Every Case branch assigns this before it is read, so no pass can reuse the previous
        ' row's values by accident. The Case Else branch leaves the loop without reading it. The
        ' same text also becomes the tail of the INSERT statement, so on any pass that inserts, it
        ' is the whole VALUES list.
        Dim strValores As String = ""
        ' Starts as an empty array and is rebuilt by Split on every pass. Only index 2 is read, so
        ' every value string must keep the grouping code as its third item. If the code moved to
        ' another position, the existence check would compare the wrong piece and could insert
        ' rows that already exist.
        Dim arrValor() As String = {}
        ' Holds the query for the version 1.2 rows and reads them through cnnEMA. The same
        ' variable later points at a new adapter for the join query, so this first adapter serves
        ' only the single Fill before the loop.
        Dim dt As New OleDb.OleDbDataAdapter(strSqlQuery, cnnEMA)
        ' Receives the rows that DataTable.Select returns for the current code. An empty array
        ' means the code is not in the snapshot and still has to be inserted. A non-empty array
        ' means the row is skipped whatever its other columns hold.
        Dim drArray() As DataRow
        ' AddWithKey makes Fill also load the table's primary key when the source reports one. The
        ' Select filter used in the loop matches on a column value and works the same with or
        ' without that key.
        dt.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' The only container for the first snapshot. Its single table is looked up by name on
        ' every pass of the loop, so the name given at Fill and the name used at Select must stay
        ' the same.
        Dim ds As New DataSet()
        ' The in-memory table is named "Catalogo_SAT" here, and the Select below looks it up by
        ' that name.
        dt.Fill(ds, "Catalogo_SAT")
        ' Created empty here and replaced by a new command for every insert and later for every
        ' update. Each one is bound to cnnEMA, which must already be open for ExecuteNonQuery to
        ' run.
        Dim cmd As New OleDb.OleDbCommand
        ' Serves as both the Case selector and the number shown in the status label. Each value
        ' from 1 to 1079 therefore selects exactly one value string, and the label reaches 1079 on
        ' the last row.
        Dim rowNo As Integer
        ' The upper bound equals the last Case number, 1079, so every row is visited and Case Else
        ' is not reached. A new catalog row needs the next Case number and this bound raised to
        ' match it.
        For rowNo = 1 To 1079
            ' Format pads the counter to four digits. For example, rowNo 7 gives "...v 1.75.0007"
            ' and rowNo 1079 gives "...v 1.75.1079".
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v 1.75." & Format(rowNo, "0000")
            ' DoEvents lets the status label repaint during the 1079 passes. It also processes any
            ' other window messages queued while this runs.
            Application.DoEvents()
            ' In this list, Nivel 0 marks section headers such as '100', '100.01', '100.02' and
            ' '200'. Nivel 1 marks three-digit codes, and Nivel 2 marks codes with a two-digit
            ' suffix. A CodAgrupAnt of '0' means the row has no old code, and the remapping step
            ' never matches it because accounts with code '0' are filtered out.
            Select Case rowNo
                ' rowNo 1 starts the list with the top header '100'. Header rows go through the
                ' same existence check as all other rows, so a header already stored under version
                ' 1.2 is skipped like any other code.
                Case 1
                    ' Each string holds the six values in the order of the INSERT column list:
                    ' Version, Nivel, CodAgrup, TipoCuenta, NombreCuenta, CodAgrupAnt. The string
                    ' is pasted verbatim into the SQL text, so a name must not contain a single
                    ' quote. The leading 1.2 must stay equal to the Version in the SELECT above,
                    ' or existing rows would not be seen and would be inserted again.
                    strValores = "1.2, 0, '100', 'Activo', 'Activo', '0'"
                ' '100.01' is a Nivel 0 header placed under '100'. Case 111 adds its sibling
                ' '100.02' much later in the list. Each is checked and inserted on its own, so
                ' their distance in the list has no effect on the result.
                Case 2
                    ' The grouping code is quoted text, so '106.10' and '106.1' stay distinct. As
                    ' a number the trailing zero would be lost.
                    strValores = "1.2, 0, '100.01', 'Activo', 'Activo a corto plazo', '0'"
                ' Worked trace for the remapping step: an account stored with CodAgrup '1' joins
                ' to this row through CodAgrupAnt '1' and is rewritten to '101'. An account stored
                ' with '1.1' joins to the row of Case 4 instead and becomes '101.01'.
                Case 3
                    strValores = "1.2, 1, '101', 'Caja', 'Caja', '1'"
                Case 4
                    strValores = "1.2, 2, '101.01', 'Caja', 'Caja y efectivo', '1.1'"
                ' In this group the old codes '2', '2.1' and '2.2' map in order to '102', '102.01'
                ' and '102.02'. The old subcode digit and the new two-digit suffix line up here,
                ' but the join does not rely on that. It matches on the whole old code.
                Case 5
                    strValores = "1.2, 1, '102', 'Bancos', 'Bancos', '2'"
                Case 6
                    ' Split on ", " turns this string into six pieces: "1.2", "2", "'102.01'",
                    ' "'Bancos'", "'Bancos nacionales'" and "'2.1'". The filter built from piece 2
                    ' is CodAgrup='102.01'.
                    strValores = "1.2, 2, '102.01', 'Bancos', 'Bancos nacionales', '2.1'"
                Case 7
                    strValores = "1.2, 2, '102.02', 'Bancos', 'Bancos extranjeros', '2.2'"
                Case 8
                    strValores = "1.2, 1, '103', 'Inversiones', 'Inversiones', '3'"
                ' Here the order differs from the old numbering: '3.2' goes to '103.01' and '3.1'
                ' goes to '103.03' in Case 11. A new suffix therefore cannot be computed from an
                ' old one; the remapping step takes it from the join row by row.
                Case 9
                    strValores = "1.2, 2, '103.01', 'Inversiones', 'Inversiones temporales', '3.2'"
                ' '103.02' has no old counterpart. The row is inserted, but no account is moved
                ' onto it by the remapping step in this function.
                Case 10
                    strValores = "1.2, 2, '103.02', 'Inversiones', 'Inversiones en fideicomisos', '0'"
                Case 11
                    strValores = "1.2, 2, '103.03', 'Inversiones', 'Otras inversiones', '3.1'"
                ' '104' carries the name 'Otros instrumentos financieros', which Case 246 also
                ' gives to '190'. Existence is checked only on CodAgrup, so both rows are inserted
                ' even though their names are equal.
                Case 12
                    strValores = "1.2, 1, '104', 'Otros instrumentos financieros', 'Otros instrumentos financieros', '0'"
                Case 13
                    strValores = "1.2, 2, '104.01', 'Otros instrumentos financieros', 'Otros instrumentos financieros', '0'"
                ' The old codes '4', '4.1', '4.2' and '4.3' map to '105', '105.01', '105.02' and
                ' '105.03'. The fourth subcode '105.04' in Case 18 has no old code.
                Case 14
                    strValores = "1.2, 1, '105', 'Clientes', 'Clientes', '4'"
                Case 15
                    strValores = "1.2, 2, '105.01', 'Clientes', 'Clientes nacionales', '4.1'"
                Case 16
                    strValores = "1.2, 2, '105.02', 'Clientes', 'Clientes extranjeros', '4.2'"
                Case 17
                    strValores = "1.2, 2, '105.03', 'Clientes', 'Clientes nacionales parte relacionada', '4.3'"
                Case 18
                    strValores = "1.2, 2, '105.04', 'Clientes', 'Clientes extranjeros parte relacionada', '0'"
                ' The old '5.x' codes skip positions here: '5.1' goes to '106.01', '5.2' to
                ' '106.03' and '5.3' to '106.05'. The even suffixes between them and '106.06' to
                ' '106.10' carry '0'.
                Case 19
                    strValores = "1.2, 1, '106', 'Cuentas y documentos por cobrar a corto plazo', 'Cuentas y documentos por cobrar a corto plazo', '5'"
                Case 20
                    strValores = "1.2, 2, '106.01', 'Cuentas y documentos por cobrar a corto plazo', 'Cuentas y documentos por cobrar a corto plazo nacional', '5.1'"
                Case 21
                    strValores = "1.2, 2, '106.02', 'Cuentas y documentos por cobrar a corto plazo', 'Cuentas y documentos por cobrar a corto plazo extranjero', '0'"
                Case 22
                    strValores = "1.2, 2, '106.03', 'Cuentas y documentos por cobrar a corto plazo', 'Cuentas y documentos por cobrar a corto plazo nacional parte relacionada', '5.2'"
                Case 23
                    strValores = "1.2, 2, '106.04', 'Cuentas y documentos por cobrar a corto plazo', 'Cuentas y documentos por cobrar a corto plazo extranjero parte relacionada', '0'"
                Case 24
                    strValores = "1.2, 2, '106.05', 'Cuentas y documentos por cobrar a corto plazo', 'Intereses por cobrar a corto plazo nacional', '5.3'"
                Case 25
                    strValores = "1.2, 2, '106.06', 'Cuentas y documentos por cobrar a corto plazo', 'Intereses por cobrar a corto plazo extranjero', '0'"
                Case 26
                    strValores = "1.2, 2, '106.07', 'Cuentas y documentos por cobrar a corto plazo', 'Intereses por cobrar a corto plazo nacional parte relacionada', '0'"
                Case 27
                    strValores = "1.2, 2, '106.08', 'Cuentas y documentos por cobrar a corto plazo', 'Intereses por cobrar a corto plazo extranjero parte relacionada', '0'"
                Case 28
                    strValores = "1.2, 2, '106.09', 'Cuentas y documentos por cobrar a corto plazo', 'Otras cuentas y documentos por cobrar a corto plazo', '0'"
                Case 29
                    strValores = "1.2, 2, '106.10', 'Cuentas y documentos por cobrar a corto plazo', 'Otras cuentas y documentos por cobrar a corto plazo parte relacionada', '0'"
                ' The old code jumps from '5.3' in the rows above to '8' here. The remapping step
                ' sends '8' to '107' and '8.1', '8.2', '8.3' and '8.4' to '107.01', '107.02',
                ' '107.03' and '107.05'. '107.04' carries '0' and receives no account.
                Case 30
                    strValores = "1.2, 1, '107', 'Deudores diversos', 'Deudores diversos', '8'"
                Case 31
                    strValores = "1.2, 2, '107.01', 'Deudores diversos', 'Funcionarios y empleados', '8.1'"
                Case 32
                    strValores = "1.2, 2, '107.02', 'Deudores diversos', 'Socios y accionistas', '8.2'"
                Case 33
                    strValores = "1.2, 2, '107.03', 'Deudores diversos', 'Partes relacionadas nacionales', '8.3'"
                Case 34
                    strValores = "1.2, 2, '107.04', 'Deudores diversos', 'Partes relacionadas extranjeros', '0'"
                Case 35
                    strValores = "1.2, 2, '107.05', 'Deudores diversos', 'Otros deudores diversos', '8.4'"
                ' '9' and '9.1' move to '108' and '108.01'. The other three '108' subcodes carry
                ' '0', so they are inserted but never receive an account from the join.
                Case 36
                    strValores = "1.2, 1, '108', 'Estimación de cuentas incobrables', 'Estimación de cuentas incobrables', '9'"
                Case 37
                    strValores = "1.2, 2, '108.01', 'Estimación de cuentas incobrables', 'Estimación de cuentas incobrables nacional', '9.1'"
                Case 38
                    strValores = "1.2, 2, '108.02', 'Estimación de cuentas incobrables', 'Estimación de cuentas incobrables extranjero', '0'"
                Case 39
                    strValores = "1.2, 2, '108.03', 'Estimación de cuentas incobrables', 'Estimación de cuentas incobrables nacional parte relacionada', '0'"
                Case 40
                    strValores = "1.2, 2, '108.04', 'Estimación de cuentas incobrables', 'Estimación de cuentas incobrables extranjero parte relacionada', '0'"
                ' The old '10.1', '10.2' and '10.3' land four rows apart, on '109.01', '109.05'
                ' and '109.09'. Each insurance, rent and interest block has four geographic or
                ' related-party variants in between, and those carry '0'.
                Case 41
                    strValores = "1.2, 1, '109', 'Pagos anticipados', 'Pagos anticipados', '10'"
                Case 42
                    strValores = "1.2, 2, '109.01', 'Pagos anticipados', 'Seguros y fianzas pagados por anticipado nacional', '10.1'"
                Case 43
                    strValores = "1.2, 2, '109.02', 'Pagos anticipados', 'Seguros y fianzas pagados por anticipado extranjero', '0'"
                Case 44
                    strValores = "1.2, 2, '109.03', 'Pagos anticipados', 'Seguros y fianzas pagados por anticipado nacional parte relacionada', '0'"
                Case 45
                    strValores = "1.2, 2, '109.04', 'Pagos anticipados', 'Seguros y fianzas pagados por anticipado extranjero parte relacionada', '0'"
                Case 46
                    strValores = "1.2, 2, '109.05', 'Pagos anticipados', 'Rentas pagados por anticipado nacional', '10.2'"
                Case 47
                    strValores = "1.2, 2, '109.06', 'Pagos anticipados', 'Rentas pagados por anticipado extranjero', '0'"
                Case 48
                    strValores = "1.2, 2, '109.07', 'Pagos anticipados', 'Rentas pagados por anticipado nacional parte relacionada', '0'"
                Case 49
                    strValores = "1.2, 2, '109.08', 'Pagos anticipados', 'Rentas pagados por anticipado extranjero parte relacionada', '0'"
                Case 50
                    strValores = "1.2, 2, '109.09', 'Pagos anticipados', 'Intereses pagados por anticipado nacional', '10.3'"
                Case 51
                    strValores = "1.2, 2, '109.10', 'Pagos anticipados', 'Intereses pagados por anticipado extranjero', '0'"
                Case 52
                    strValores = "1.2, 2, '109.11', 'Pagos anticipados', 'Intereses pagados por anticipado nacional parte relacionada', '0'"
                Case 53
                    strValores = "1.2, 2, '109.12', 'Pagos anticipados', 'Intereses pagados por anticipado extranjero parte relacionada', '0'"
                Case 54
                    strValores = "1.2, 2, '109.13', 'Pagos anticipados', 'Factoraje financiero pagados por anticipado nacional', '0'"
                Case 55
                    strValores = "1.2, 2, '109.14', 'Pagos anticipados', 'Factoraje financiero pagados por anticipado extranjero', '0'"
                Case 56
                    strValores = "1.2, 2, '109.15', 'Pagos anticipados', 'Factoraje financiero pagados por anticipado nacional parte relacionada', '0'"
                Case 57
                    strValores = "1.2, 2, '109.16', 'Pagos anticipados', 'Factoraje financiero pagados por anticipado extranjero parte relacionada', '0'"
                Case 58
                    strValores = "1.2, 2, '109.17', 'Pagos anticipados', 'Arrendamiento financiero pagados por anticipado nacional', '0'"
                Case 59
                    strValores = "1.2, 2, '109.18', 'Pagos anticipados', 'Arrendamiento financiero pagados por anticipado extranjero', '0'"
                Case 60
                    strValores = "1.2, 2, '109.19', 'Pagos anticipados', 'Arrendamiento financiero pagados por anticipado nacional parte relacionada', '0'"
                Case 61
                    strValores = "1.2, 2, '109.20', 'Pagos anticipados', 'Arrendamiento financiero pagados por anticipado extranjero parte relacionada', '0'"
                ' '109.21' to '109.23' close the '109' group. From Case 41 through Case 64 this
                ' group alone takes 24 passes of the loop and 24 possible inserts.
                Case 62
                    strValores = "1.2, 2, '109.21', 'Pagos anticipados', 'Pérdida por deterioro de pagos anticipados', '0'"
                Case 63
                    strValores = "1.2, 2, '109.22', 'Pagos anticipados', 'Derechos fiduciarios', '0'"
                Case 64
                    strValores = "1.2, 2, '109.23', 'Pagos anticipados', 'Otros pagos anticipados', '0'"
                ' Cases 65 to 70 are three header and subcode pairs, '110', '111' and '112', and
                ' all six carry '0'. They are inserted as catalog rows but take no part in the
                ' remapping step.
                Case 65
                    strValores = "1.2, 1, '110', 'Subsidio al empleo por aplicar', 'Subsidio al empleo por aplicar', '0'"
                Case 66
                    strValores = "1.2, 2, '110.01', 'Subsidio al empleo por aplicar', 'Subsidio al empleo por aplicar', '0'"
                Case 67
                    strValores = "1.2, 1, '111', 'Crédito al diesel por acreditar', 'Crédito al diesel por acreditar', '0'"
                Case 68
                    strValores = "1.2, 2, '111.01', 'Crédito al diesel por acreditar', 'Crédito al diesel por acreditar', '0'"
                Case 69
                    strValores = "1.2, 1, '112', 'Otros estímulos', 'Otros estímulos', '0'"
                Case 70
                    strValores = "1.2, 2, '112.01', 'Otros estímulos', 'Otros estímulos', '0'"
                ' Here the suffixes follow the old numbering for five rows: '11.1' to '11.5'
                ' become '113.01' to '113.05'. '11.6' then skips the two '0' rows '113.06' and
                ' '113.07' and becomes '113.08' in Case 79.
                Case 71
                    strValores = "1.2, 1, '113', 'Impuestos a favor', 'Impuestos a favor', '11'"
                Case 72
                    strValores = "1.2, 2, '113.01', 'Impuestos a favor', 'IVA a favor', '11.1'"
                Case 73
                    strValores = "1.2, 2, '113.02', 'Impuestos a favor', 'ISR a favor', '11.2'"
                Case 74
                    strValores = "1.2, 2, '113.03', 'Impuestos a favor', 'IETU a favor', '11.3'"
                Case 75
                    strValores = "1.2, 2, '113.04', 'Impuestos a favor', 'IDE a favor', '11.4'"
                Case 76
                    strValores = "1.2, 2, '113.05', 'Impuestos a favor', 'IA a favor', '11.5'"
                ' 'Subsidio al empleo' as a subcode here and 'Subsidio al empleo por aplicar'
                ' under '110' are different codes. Each is looked up only by its own CodAgrup, so
                ' both are inserted.
                Case 77
                    strValores = "1.2, 2, '113.06', 'Impuestos a favor', 'Subsidio al empleo', '0'"
                Case 78
                    strValores = "1.2, 2, '113.07', 'Impuestos a favor', 'Pago de lo indebido', '0'"
                Case 79
                    strValores = "1.2, 2, '113.08', 'Impuestos a favor', 'Otros impuestos a favor', '11.6'"
                ' '12' and '12.1' map to '114' and '114.01'. The same pattern, one old header with
                ' a single '.1' subcode becoming a new header with a single '.01' subcode, repeats
                ' below for '117', '121' and '151' to '156'.
                Case 80
                    strValores = "1.2, 1, '114', 'Pagos provisionales', 'Pagos provisionales', '12'"
                Case 81
                    strValores = "1.2, 2, '114.01', 'Pagos provisionales', 'Pagos provisionales de ISR', '12.1'"
                ' '13' and '13.1' map to '115' and '115.01', and that subcode has the same name
                ' 'Inventario' as its header. The five inventory subcodes after it and '115.07'
                ' carry '0'.
                Case 82
                    strValores = "1.2, 1, '115', 'Inventario', 'Inventario', '13'"
                Case 83
                    strValores = "1.2, 2, '115.01', 'Inventario', 'Inventario', '13.1'"
                Case 84
                    strValores = "1.2, 2, '115.02', 'Inventario', 'Materia prima y materiales', '0'"
                Case 85
                    strValores = "1.2, 2, '115.03', 'Inventario', 'Producción en proceso', '0'"
                Case 86
                    strValores = "1.2, 2, '115.04', 'Inventario', 'Productos terminados', '0'"
                Case 87
                    strValores = "1.2, 2, '115.05', 'Inventario', 'Mercancías en tránsito', '0'"
                Case 88
                    strValores = "1.2, 2, '115.06', 'Inventario', 'Mercancías en poder de terceros', '0'"
                Case 89
                    strValores = "1.2, 2, '115.07', 'Inventario', 'Otros', '0'"
                Case 90
                    strValores = "1.2, 1, '116', 'Estimación de inventarios obsoletos y de lento movimiento', 'Estimación de inventarios obsoletos y de lento movimiento', '0'"
                Case 91
                    strValores = "1.2, 2, '116.01', 'Estimación de inventarios obsoletos y de lento movimiento', 'Estimación de inventarios obsoletos y de lento movimiento', '0'"
                ' '14' and '14.1' map to '117' and '117.01'. An account coded '14' becomes '117',
                ' and one coded '14.1' becomes '117.01'.
                Case 92
                    strValores = "1.2, 1, '117', 'Obras en proceso de inmuebles', 'Obras en proceso de inmuebles', '14'"
                Case 93
                    strValores = "1.2, 2, '117.01', 'Obras en proceso de inmuebles', 'Obras en proceso de inmuebles', '14.1'"
                ' '15.1' to '15.4' keep their order: old suffix n becomes new suffix '0n' under
                ' '118'. For example, an account coded '15.3' ends up with '118.03'.
                Case 94
                    strValores = "1.2, 1, '118', 'Impuestos acreditables pagados', 'Impuestos acreditables pagados', '15'"
                Case 95
                    strValores = "1.2, 2, '118.01', 'Impuestos acreditables pagados', 'IVA acreditable pagado', '15.1'"
                Case 96
                    strValores = "1.2, 2, '118.02', 'Impuestos acreditables pagados', 'IVA acreditable de importación pagado', '15.2'"
                Case 97
                    strValores = "1.2, 2, '118.03', 'Impuestos acreditables pagados', 'IEPS acreditable pagado', '15.3'"
                Case 98
                    strValores = "1.2, 2, '118.04', 'Impuestos acreditables pagados', 'IEPS pagado en importación', '15.4'"
                ' The same ordered mapping holds for the '16' group: '16', '16.1', '16.2', '16.3'
                ' and '16.4' become '119', '119.01', '119.02', '119.03' and '119.04'.
                Case 99
                    strValores = "1.2, 1, '119', 'Impuestos acreditables por pagar', 'Impuestos acreditables por pagar', '16'"
                Case 100
                    strValores = "1.2, 2, '119.01', 'Impuestos acreditables por pagar', 'IVA pendiente de pago', '16.1'"
                Case 101
                    strValores = "1.2, 2, '119.02', 'Impuestos acreditables por pagar', 'IVA de importación pendiente de pago', '16.2'"
                Case 102
                    strValores = "1.2, 2, '119.03', 'Impuestos acreditables por pagar', 'IEPS pendiente de pago', '16.3'"
                Case 103
                    strValores = "1.2, 2, '119.04', 'Impuestos acreditables por pagar', 'IEPS pendiente de pago en importación', '16.4'"
                ' '17' and '17.1' map to '120' and '120.01'. The three '120' subcodes after it
                ' carry '0' and are inserted without any account mapped to them.
                Case 104
                    strValores = "1.2, 1, '120', 'Anticipo a proveedores', 'Anticipo a proveedores', '17'"
                Case 105
                    strValores = "1.2, 2, '120.01', 'Anticipo a proveedores', 'Anticipo a proveedores nacional', '17.1'"
                Case 106
                    strValores = "1.2, 2, '120.02', 'Anticipo a proveedores', 'Anticipo a proveedores extranjero', '0'"
                Case 107
                    strValores = "1.2, 2, '120.03', 'Anticipo a proveedores', 'Anticipo a proveedores nacional parte relacionada', '0'"
                Case 108
                    strValores = "1.2, 2, '120.04', 'Anticipo a proveedores', 'Anticipo a proveedores extranjero parte relacionada', '0'"
                ' '18' and '18.1' map to '121' and '121.01'. This is the last mapped pair before
                ' the header '100.02' in Case 111.
                Case 109
                    strValores = "1.2, 1, '121', 'Otros activos a corto plazo', 'Otros activos a corto plazo', '18'"
                Case 110
                    strValores = "1.2, 2, '121.01', 'Otros activos a corto plazo', 'Otros activos a corto plazo', '18.1'"
                ' This header is inserted after '121.01' and before '151', so the insert order
                ' follows the list and not the sort order of the codes. The existence check looks
                ' up one code at a time, so the order makes no difference to which rows are
                ' inserted.
                Case 111
                    strValores = "1.2, 0, '100.02', 'Otros activos a corto plazo', 'Activo a largo plazo', '0'"
                ' From '19' to '24', each old header and its '.1' subcode map to one of '151' to
                ' '156' and its '.01' row. That gives six pairs in Cases 112 to 123. For example,
                ' '21.1' becomes '153.01'.
                Case 112
                    strValores = "1.2, 1, '151', 'Terrenos', 'Terrenos', '19'"
                Case 113
                    strValores = "1.2, 2, '151.01', 'Terrenos', 'Terrenos', '19.1'"
                Case 114
                    strValores = "1.2, 1, '152', 'Edificios', 'Edificios', '20'"
                Case 115
                    strValores = "1.2, 2, '152.01', 'Edificios', 'Edificios', '20.1'"
                Case 116
                    strValores = "1.2, 1, '153', 'Maquinaria y equipo', 'Maquinaria y equipo', '21'"
                Case 117
                    strValores = "1.2, 2, '153.01', 'Maquinaria y equipo', 'Maquinaria y equipo', '21.1'"
                ' Both names hold three ", " separators, so Split finds 11 separators in all and
                ' returns 12 pieces instead of six. arrValor(2) is still "'154'", because the
                ' first comma inside the names comes after the code.
                Case 118
                    strValores = "1.2, 1, '154', 'Automóviles, autobuses, camiones de carga, tractocamiones, montacargas y remolques', 'Automóviles, autobuses, camiones de carga, tractocamiones, montacargas y remolques', '22'"
                Case 119
                    strValores = "1.2, 2, '154.01', 'Automóviles, autobuses, camiones de carga, tractocamiones, montacargas y remolques', 'Automóviles, autobuses, camiones de carga, tractocamiones, montacargas y remolques', '22.1'"
                Case 120
                    strValores = "1.2, 1, '155', 'Mobiliario y equipo de oficina', 'Mobiliario y equipo de oficina', '23'"
                Case 121
                    strValores = "1.2, 2, '155.01', 'Mobiliario y equipo de oficina', 'Mobiliario y equipo de oficina', '23.1'"
                Case 122
                    strValores = "1.2, 1, '156', 'Equipo de cómputo', 'Equipo de cómputo', '24'"
                Case 123
                    strValores = "1.2, 2, '156.01', 'Equipo de cómputo', 'Equipo de cómputo', '24.1'"
                ' From '157' to '170' every header and subcode carries '0' in Cases 124 to 151.
                ' These 28 rows can be inserted, but none receives an account in the remapping
                ' step.
                Case 124
                    strValores = "1.2, 1, '157', 'Equipo de comunicación', 'Equipo de comunicación', '0'"
                Case 125
                    strValores = "1.2, 2, '157.01', 'Equipo de comunicación', 'Equipo de comunicación', '0'"
                Case 126
                    strValores = "1.2, 1, '158', 'Activos biológicos, vegetales y semovientes', 'Activos biológicos, vegetales y semovientes', '0'"
                Case 127
                    strValores = "1.2, 2, '158.01', 'Activos biológicos, vegetales y semovientes', 'Activos biológicos, vegetales y semovientes', '0'"
                Case 128
                    strValores = "1.2, 1, '159', 'Obras en proceso de activos fijos', 'Obras en proceso de activos fijos', '0'"
                Case 129
                    strValores = "1.2, 2, '159.01', 'Obras en proceso de activos fijos', 'Obras en proceso de activos fijos', '0'"
                Case 130
                    strValores = "1.2, 1, '160', 'Otros activos fijos', 'Otros activos fijos', '0'"
                Case 131
                    strValores = "1.2, 2, '160.01', 'Otros activos fijos', 'Otros activos fijos', '0'"
                Case 132
                    strValores = "1.2, 1, '161', 'Ferrocarriles', 'Ferrocarriles', '0'"
                Case 133
                    strValores = "1.2, 2, '161.01', 'Ferrocarriles', 'Ferrocarriles', '0'"
                Case 134
                    strValores = "1.2, 1, '162', 'Embarcaciones', 'Embarcaciones', '0'"
                Case 135
                    strValores = "1.2, 2, '162.01', 'Embarcaciones', 'Embarcaciones', '0'"
                Case 136
                    strValores = "1.2, 1, '163', 'Aviones', 'Aviones', '0'"
                Case 137
                    strValores = "1.2, 2, '163.01', 'Aviones', 'Aviones', '0'"
                Case 138
                    strValores = "1.2, 1, '164', 'Troqueles, moldes, matrices y herramental', 'Troqueles, moldes, matrices y herramental', '0'"
                Case 139
                    strValores = "1.2, 2, '164.01', 'Troqueles, moldes, matrices y herramental', 'Troqueles, moldes, matrices y herramental', '0'"
                Case 140
                    strValores = "1.2, 1, '165', 'Equipo de comunicaciones telefónicas', 'Equipo de comunicaciones telefónicas', '0'"
                Case 141
                    strValores = "1.2, 2, '165.01', 'Equipo de comunicaciones telefónicas', 'Equipo de comunicaciones telefónicas', '0'"
                Case 142
                    strValores = "1.2, 1, '166', 'Equipo de comunicación satelital', 'Equipo de comunicación satelital', '0'"
                Case 143
                    strValores = "1.2, 2, '166.01', 'Equipo de comunicación satelital', 'Equipo de comunicación satelital', '0'"
                Case 144
                    strValores = "1.2, 1, '167', 'Equipo de adaptaciones para personas con capacidades diferentes', 'Equipo de adaptaciones para personas con capacidades diferentes', '0'"
                Case 145
                    strValores = "1.2, 2, '167.01', 'Equipo de adaptaciones para personas con capacidades diferentes', 'Equipo de adaptaciones para personas con capacidades diferentes', '0'"
                ' The name is far longer than most and is sent as-is inside the INSERT text. The
                ' TipoCuenta and NombreCuenta columns must accept a text of this length. A
                ' rejected insert sends control to the handler, and the rows after it are not
                ' reached.
                Case 146
                    strValores = "1.2, 1, '168', 'Maquinaria y equipo de generación de energía de fuentes renovables o de sistemas de cogeneración de electricidad eficiente', 'Maquinaria y equipo de generación de energía de fuentes renovables o de sistemas de cogeneración de electricidad eficiente', '0'"
                Case 147
                    strValores = "1.2, 2, '168.01', 'Maquinaria y equipo de generación de energía de fuentes renovables o de sistemas de cogeneración de electricidad eficiente', 'Maquinaria y equipo de generación de energía de fuentes renovables o de sistemas de cogeneración de electricidad eficiente', '0'"
                Case 148
                    strValores = "1.2, 1, '169', 'Otra maquinaria y equipo', 'Otra maquinaria y equipo', '0'"
                Case 149
                    strValores = "1.2, 2, '169.01', 'Otra maquinaria y equipo', 'Otra maquinaria y equipo', '0'"
                Case 150
                    strValores = "1.2, 1, '170', 'Adaptaciones y mejoras', 'Adaptaciones y mejoras', '0'"
                Case 151
                    strValores = "1.2, 2, '170.01', 'Adaptaciones y mejoras', 'Adaptaciones y mejoras', '0'"
                ' '25.1' to '25.5' map in order to '171.01' to '171.05'. '25.6' jumps to '171.08',
                ' and '26.1' lands on '171.17' in Case 169.
                Case 152
                    strValores = "1.2, 1, '171', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de activos fijos', '25'"
                Case 153
                    strValores = "1.2, 2, '171.01', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de edificios', '25.1'"
                Case 154
                    strValores = "1.2, 2, '171.02', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de maquinaria y equipo', '25.2'"
                Case 155
                    strValores = "1.2, 2, '171.03', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de automóviles, autobuses, camiones de carga, tractocamiones, montacargas y remolques', '25.3'"
                Case 156
                    strValores = "1.2, 2, '171.04', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de mobiliario y equipo de oficina', '25.4'"
                Case 157
                    strValores = "1.2, 2, '171.05', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de equipo de cómputo', '25.5'"
                Case 158
                    strValores = "1.2, 2, '171.06', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de equipo de comunicación', '0'"
                Case 159
                    strValores = "1.2, 2, '171.07', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de activos biológicos, vegetales y semovientes', '0'"
                Case 160
                    strValores = "1.2, 2, '171.08', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de otros activos fijos', '25.6'"
                Case 161
                    strValores = "1.2, 2, '171.09', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de ferrocarriles', '0'"
                Case 162
                    strValores = "1.2, 2, '171.10', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de embarcaciones', '0'"
                Case 163
                    strValores = "1.2, 2, '171.11', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de aviones', '0'"
                Case 164
                    strValores = "1.2, 2, '171.12', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de troqueles, moldes, matrices y herramental', '0'"
                Case 165
                    strValores = "1.2, 2, '171.13', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de equipo de comunicaciones telefónicas', '0'"
                Case 166
                    strValores = "1.2, 2, '171.14', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de equipo de comunicación satelital', '0'"
                Case 167
                    strValores = "1.2, 2, '171.15', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de equipo de adaptaciones para personas con capacidades diferentes', '0'"
                Case 168
                    strValores = "1.2, 2, '171.16', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de maquinaria y equipo de generación de energía de fuentes renovables o de sistemas de cogeneración de electricidad eficiente', '0'"
                ' '26.1' maps here, but no row in this list carries the header '26'. An account
                ' coded '26' therefore finds no match among these rows and keeps its code.
                Case 169
                    strValores = "1.2, 2, '171.17', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de adaptaciones y mejoras', '26.1'"
                Case 170
                    strValores = "1.2, 2, '171.18', 'Depreciación acumulada de activos fijos', 'Depreciación acumulada de otra maquinaria y equipo', '0'"
                ' The '172' block, Cases 171 to 189, has nineteen rows and every one carries '0'.
                ' None of these rows takes part in the join.
                Case 171
                    strValores = "1.2, 1, '172', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de activos fijos', '0'"
                Case 172
                    strValores = "1.2, 2, '172.01', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de edificios', '0'"
                Case 173
                    strValores = "1.2, 2, '172.02', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de maquinaria y equipo', '0'"
                Case 174
                    strValores = "1.2, 2, '172.03', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de automóviles, autobuses, camiones de carga, tractocamiones, montacargas y remolques', '0'"
                Case 175
                    strValores = "1.2, 2, '172.04', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de mobiliario y equipo de oficina', '0'"
                Case 176
                    strValores = "1.2, 2, '172.05', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de equipo de cómputo', '0'"
                Case 177
                    strValores = "1.2, 2, '172.06', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de equipo de comunicación', '0'"
                Case 178
                    strValores = "1.2, 2, '172.07', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de activos biológicos, vegetales y semovientes', '0'"
                Case 179
                    strValores = "1.2, 2, '172.08', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de otros activos fijos', '0'"
                Case 180
                    strValores = "1.2, 2, '172.09', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de ferrocarriles', '0'"
                Case 181
                    strValores = "1.2, 2, '172.10', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de embarcaciones', '0'"
                Case 182
                    strValores = "1.2, 2, '172.11', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de aviones', '0'"
                Case 183
                    strValores = "1.2, 2, '172.12', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de troqueles, moldes, matrices y herramental', '0'"
                Case 184
                    strValores = "1.2, 2, '172.13', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de equipo de comunicaciones telefónicas', '0'"
                Case 185
                    strValores = "1.2, 2, '172.14', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de equipo de comunicación satelital', '0'"
                Case 186
                    strValores = "1.2, 2, '172.15', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de equipo de adaptaciones para personas con capacidades diferentes', '0'"
                Case 187
                    strValores = "1.2, 2, '172.16', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de maquinaria y equipo de generación de energía de fuentes renovables o de sistemas de cogeneración de electricidad eficiente', '0'"
                Case 188
                    strValores = "1.2, 2, '172.17', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de adaptaciones y mejoras', '0'"
                Case 189
                    strValores = "1.2, 2, '172.18', 'Pérdida por deterioro acumulado de activos fijos', 'Pérdida por deterioro acumulado de otra maquinaria y equipo', '0'"
                Case 190
                    strValores = "1.2, 1, '173', 'Gastos diferidos', 'Gastos diferidos', '0'"
                Case 191
                    strValores = "1.2, 2, '173.01', 'Gastos diferidos', 'Gastos diferidos', '0'"
                ' '27' and '27.1' map to '174' and '174.01', and '28' and '28.1' map to '181' and
                ' '181.01' in Case 206. The groups '175' to '180' between them carry '0'.
                Case 192
                    strValores = "1.2, 1, '174', 'Gastos pre operativos', 'Gastos pre operativos', '27'"
                Case 193
                    strValores = "1.2, 2, '174.01', 'Gastos pre operativos', 'Gastos pre operativos', '27.1'"
                Case 194
                    strValores = "1.2, 1, '175', 'Regalías, asistencia técnica y otros gastos diferidos', 'Regalías, asistencia técnica y otros gastos diferidos', '0'"
                Case 195
                    strValores = "1.2, 2, '175.01', 'Regalías, asistencia técnica y otros gastos diferidos', 'Regalías, asistencia técnica y otros gastos diferidos', '0'"
                Case 196
                    strValores = "1.2, 1, '176', 'Activos intangibles', 'Activos intangibles', '0'"
                Case 197
                    strValores = "1.2, 2, '176.01', 'Activos intangibles', 'Activos intangibles', '0'"
                Case 198
                    strValores = "1.2, 1, '177', 'Gastos de organización', 'Gastos de organización', '0'"
                Case 199
                    strValores = "1.2, 2, '177.01', 'Gastos de organización', 'Gastos de organización', '0'"
                Case 200
                    strValores = "1.2, 1, '178', 'Investigación y desarrollo de mercado', 'Investigación y desarrollo de mercado', '0'"
                Case 201
                    strValores = "1.2, 2, '178.01', 'Investigación y desarrollo de mercado', 'Investigación y desarrollo de mercado', '0'"
                Case 202
                    strValores = "1.2, 1, '179', 'Marcas y patentes', 'Marcas y patentes', '0'"
                Case 203
                    strValores = "1.2, 2, '179.01', 'Marcas y patentes', 'Marcas y patentes', '0'"
                Case 204
                    strValores = "1.2, 1, '180', 'Crédito mercantil', 'Crédito mercantil', '0'"
                Case 205
                    strValores = "1.2, 2, '180.01', 'Crédito mercantil', 'Crédito mercantil', '0'"
                Case 206
                    strValores = "1.2, 1, '181', 'Gastos de instalación', 'Gastos de instalación', '28'"
                Case 207
                    strValores = "1.2, 2, '181.01', 'Gastos de instalación', 'Gastos de instalación', '28.1'"
                Case 208
                    strValores = "1.2, 1, '182', 'Otros activos diferidos', 'Otros activos diferidos', '0'"
                Case 209
                    strValores = "1.2, 2, '182.01', 'Otros activos diferidos', 'Otros activos diferidos', '0'"
                ' '183' and its ten subcodes, Cases 210 to 220, carry '0'. No account is moved
                ' into this block by the remapping step.
                Case 210
                    strValores = "1.2, 1, '183', 'Amortización acumulada de activos diferidos', 'Amortización acumulada de activos diferidos', '0'"
                Case 211
                    strValores = "1.2, 2, '183.01', 'Amortización acumulada de activos diferidos', 'Amortización acumulada de gastos diferidos', '0'"
                Case 212
                    strValores = "1.2, 2, '183.02', 'Amortización acumulada de activos diferidos', 'Amortización acumulada de gastos pre operativos', '0'"
                Case 213
                    strValores = "1.2, 2, '183.03', 'Amortización acumulada de activos diferidos', 'Amortización acumulada de regalías, asistencia técnica y otros gastos diferidos', '0'"
                Case 214
                    strValores = "1.2, 2, '183.04', 'Amortización acumulada de activos diferidos', 'Amortización acumulada de activos intangibles', '0'"
                Case 215
                    strValores = "1.2, 2, '183.05', 'Amortización acumulada de activos diferidos', 'Amortización acumulada de gastos de organización', '0'"
                Case 216
                    strValores = "1.2, 2, '183.06', 'Amortización acumulada de activos diferidos', 'Amortización acumulada de investigación y desarrollo de mercado', '0'"
                Case 217
                    strValores = "1.2, 2, '183.07', 'Amortización acumulada de activos diferidos', 'Amortización acumulada de marcas y patentes', '0'"
                Case 218
                    strValores = "1.2, 2, '183.08', 'Amortización acumulada de activos diferidos', 'Amortización acumulada de crédito mercantil', '0'"
                Case 219
                    strValores = "1.2, 2, '183.09', 'Amortización acumulada de activos diferidos', 'Amortización acumulada de gastos de instalación', '0'"
                Case 220
                    strValores = "1.2, 2, '183.10', 'Amortización acumulada de activos diferidos', 'Amortización acumulada de otros activos diferidos', '0'"
                ' The old code jumps from '28.1' to '32' here. '32.1' maps to '184.01', while
                ' '184.02' and '184.03' carry '0'.
                Case 221
                    strValores = "1.2, 1, '184', 'Depósitos en garantía', 'Depósitos en garantía', '32'"
                Case 222
                    strValores = "1.2, 2, '184.01', 'Depósitos en garantía', 'Depósitos de fianzas', '32.1'"
                Case 223
                    strValores = "1.2, 2, '184.02', 'Depósitos en garantía', 'Depósitos de arrendamiento de bienes inmuebles', '0'"
                Case 224
                    strValores = "1.2, 2, '184.03', 'Depósitos en garantía', 'Otros depósitos en garantía', '0'"
                ' '34' and '34.1' go to '185' and '185.01'. Case 413 inserts a separate '259'
                ' header with the same name 'Impuestos diferidos'. The two rows coexist because
                ' only CodAgrup is checked.
                Case 225
                    strValores = "1.2, 1, '185', 'Impuestos diferidos', 'Impuestos diferidos', '34'"
                Case 226
                    strValores = "1.2, 2, '185.01', 'Impuestos diferidos', 'Impuestos diferidos ISR', '34.1'"
                ' '35' and '35.1' go to '186' and '186.01'. The nine '186' subcodes after it carry
                ' '0'.
                Case 227
                    strValores = "1.2, 1, '186', 'Cuentas y documentos por cobrar a largo plazo', 'Cuentas y documentos por cobrar a largo plazo', '35'"
                Case 228
                    strValores = "1.2, 2, '186.01', 'Cuentas y documentos por cobrar a largo plazo', 'Cuentas y documentos por cobrar a largo plazo nacional', '35.1'"
                Case 229
                    strValores = "1.2, 2, '186.02', 'Cuentas y documentos por cobrar a largo plazo', 'Cuentas y documentos por cobrar a largo plazo extranjero', '0'"
                Case 230
                    strValores = "1.2, 2, '186.03', 'Cuentas y documentos por cobrar a largo plazo', 'Cuentas y documentos por cobrar a largo plazo nacional parte relacionada', '0'"
                Case 231
                    strValores = "1.2, 2, '186.04', 'Cuentas y documentos por cobrar a largo plazo', 'Cuentas y documentos por cobrar a largo plazo extranjero parte relacionada', '0'"
                Case 232
                    strValores = "1.2, 2, '186.05', 'Cuentas y documentos por cobrar a largo plazo', 'Intereses por cobrar a largo plazo nacional', '0'"
                Case 233
                    strValores = "1.2, 2, '186.06', 'Cuentas y documentos por cobrar a largo plazo', 'Intereses por cobrar a largo plazo extranjero', '0'"
                Case 234
                    strValores = "1.2, 2, '186.07', 'Cuentas y documentos por cobrar a largo plazo', 'Intereses por cobrar a largo plazo nacional parte relacionada', '0'"
                Case 235
                    strValores = "1.2, 2, '186.08', 'Cuentas y documentos por cobrar a largo plazo', 'Intereses por cobrar a largo plazo extranjero parte relacionada', '0'"
                Case 236
                    strValores = "1.2, 2, '186.09', 'Cuentas y documentos por cobrar a largo plazo', 'Otras cuentas y documentos por cobrar a largo plazo', '0'"
                Case 237
                    strValores = "1.2, 2, '186.10', 'Cuentas y documentos por cobrar a largo plazo', 'Otras cuentas y documentos por cobrar a largo plazo parte relacionada', '0'"
                ' Cases 238 to 249 cover '187' to '191', and every one of these rows carries '0'.
                Case 238
                    strValores = "1.2, 1, '187', 'Participación de los trabajadores en las utilidades diferidas', 'Participación de los trabajadores en las utilidades diferidas', '0'"
                Case 239
                    strValores = "1.2, 2, '187.01', 'Participación de los trabajadores en las utilidades diferidas', 'Participación de los trabajadores en las utilidades diferidas', '0'"
                Case 240
                    strValores = "1.2, 1, '188', 'Inversiones permanentes en acciones', 'Inversiones permanentes en acciones', '0'"
                Case 241
                    strValores = "1.2, 2, '188.01', 'Inversiones permanentes en acciones', 'Inversiones a largo plazo en subsidiarias', '0'"
                Case 242
                    strValores = "1.2, 2, '188.02', 'Inversiones permanentes en acciones', 'Inversiones a largo plazo en asociadas', '0'"
                Case 243
                    strValores = "1.2, 2, '188.03', 'Inversiones permanentes en acciones', 'Otras inversiones permanentes en acciones', '0'"
                Case 244
                    strValores = "1.2, 1, '189', 'Estimación por deterioro de inversiones permanentes en acciones', 'Estimación por deterioro de inversiones permanentes en acciones', '0'"
                Case 245
                    strValores = "1.2, 2, '189.01', 'Estimación por deterioro de inversiones permanentes en acciones', 'Estimación por deterioro de inversiones permanentes en acciones', '0'"
                Case 246
                    strValores = "1.2, 1, '190', 'Otros instrumentos financieros', 'Otros instrumentos financieros', '0'"
                Case 247
                    strValores = "1.2, 2, '190.01', 'Otros instrumentos financieros', 'Otros instrumentos financieros', '0'"
                Case 248
                    strValores = "1.2, 1, '191', 'Otros activos a largo plazo', 'Otros activos a largo plazo', '0'"
                Case 249
                    strValores = "1.2, 2, '191.01', 'Otros activos a largo plazo', 'Otros activos a largo plazo', '0'"
                ' rowNo 250 reaches the second top-level header '200', so the asset part of the
                ' list spans Cases 1 to 249. At this pass the status label reads '...v 1.75.0250'.
                Case 250
                    strValores = "1.2, 0, '200', 'Pasivo', 'Pasivo', '0'"
                Case 251
                    strValores = "1.2, 0, '200.01', 'Pasivo', 'Pasivo a corto plazo', '0'"
                ' '37', '37.1', '37.2' and '37.3' map in order to '201', '201.01', '201.02' and
                ' '201.03'. '201.04' has no old code.
                Case 252
                    strValores = "1.2, 1, '201', 'Proveedores', 'Proveedores', '37'"
                Case 253
                    strValores = "1.2, 2, '201.01', 'Proveedores', 'Proveedores nacionales', '37.1'"
                Case 254
                    strValores = "1.2, 2, '201.02', 'Proveedores', 'Proveedores extranjeros', '37.2'"
                Case 255
                    strValores = "1.2, 2, '201.03', 'Proveedores', 'Proveedores nacionales parte relacionada', '37.3'"
                Case 256
                    strValores = "1.2, 2, '201.04', 'Proveedores', 'Proveedores extranjeros parte relacionada', '0'"
                ' '38' maps to '202'. Within the group the first pair is reversed: '38.2' maps to
                ' '202.01' and '38.1' to '202.03'. '38.5' lands on '202.07' and '38.3' on
                ' '202.11', and no row of this group carries '38.4'.
                Case 257
                    strValores = "1.2, 1, '202', 'Cuentas por pagar a corto plazo', 'Cuentas por pagar a corto plazo', '38'"
                Case 258
                    strValores = "1.2, 2, '202.01', 'Cuentas por pagar a corto plazo', 'Documentos por pagar bancario y financiero nacional', '38.2'"
                Case 259
                    strValores = "1.2, 2, '202.02', 'Cuentas por pagar a corto plazo', 'Documentos por pagar bancario y financiero extranjero', '0'"
                Case 260
                    strValores = "1.2, 2, '202.03', 'Cuentas por pagar a corto plazo', 'Documentos y cuentas por pagar a corto plazo nacional', '38.1'"
                Case 261
                    strValores = "1.2, 2, '202.04', 'Cuentas por pagar a corto plazo', 'Documentos y cuentas por pagar a corto plazo extranjero', '0'"
                Case 262
                    strValores = "1.2, 2, '202.05', 'Cuentas por pagar a corto plazo', 'Documentos y cuentas por pagar a corto plazo nacional parte relacionada', '0'"
                Case 263
                    strValores = "1.2, 2, '202.06', 'Cuentas por pagar a corto plazo', 'Documentos y cuentas por pagar a corto plazo extranjero parte relacionada', '0'"
                Case 264
                    strValores = "1.2, 2, '202.07', 'Cuentas por pagar a corto plazo', 'Intereses por pagar a corto plazo nacional', '38.5'"
                Case 265
                    strValores = "1.2, 2, '202.08', 'Cuentas por pagar a corto plazo', 'Intereses por pagar a corto plazo extranjero', '0'"
                Case 266
                    strValores = "1.2, 2, '202.09', 'Cuentas por pagar a corto plazo', 'Intereses por pagar a corto plazo nacional parte relacionada', '0'"
                Case 267
                    strValores = "1.2, 2, '202.10', 'Cuentas por pagar a corto plazo', 'Intereses por pagar a corto plazo extranjero parte relacionada', '0'"
                Case 268
                    strValores = "1.2, 2, '202.11', 'Cuentas por pagar a corto plazo', 'Dividendo por pagar nacional', '38.3'"
                Case 269
                    strValores = "1.2, 2, '202.12', 'Cuentas por pagar a corto plazo', 'Dividendo por pagar extranjero', '0'"
                ' '203' and its eighteen subcodes, Cases 270 to 288, all carry '0'. They are
                ' inserted but receive no accounts.
                Case 270
                    strValores = "1.2, 1, '203', 'Cobros anticipados a corto plazo', 'Cobros anticipados a corto plazo', '0'"
                Case 271
                    strValores = "1.2, 2, '203.01', 'Cobros anticipados a corto plazo', 'Rentas cobradas por anticipado a corto plazo nacional', '0'"
                Case 272
                    strValores = "1.2, 2, '203.02', 'Cobros anticipados a corto plazo', 'Rentas cobradas por anticipado a corto plazo extranjero', '0'"
                Case 273
                    strValores = "1.2, 2, '203.03', 'Cobros anticipados a corto plazo', 'Rentas cobradas por anticipado a corto plazo nacional parte relacionada', '0'"
                Case 274
                    strValores = "1.2, 2, '203.04', 'Cobros anticipados a corto plazo', 'Rentas cobradas por anticipado a corto plazo extranjero parte relacionada', '0'"
                Case 275
                    strValores = "1.2, 2, '203.05', 'Cobros anticipados a corto plazo', 'Intereses cobrados por anticipado a corto plazo nacional', '0'"
                Case 276
                    strValores = "1.2, 2, '203.06', 'Cobros anticipados a corto plazo', 'Intereses cobrados por anticipado a corto plazo extranjero', '0'"
                Case 277
                    strValores = "1.2, 2, '203.07', 'Cobros anticipados a corto plazo', 'Intereses cobrados por anticipado a corto plazo nacional parte relacionada', '0'"
                Case 278
                    strValores = "1.2, 2, '203.08', 'Cobros anticipados a corto plazo', 'Intereses cobrados por anticipado a corto plazo extranjero parte relacionada', '0'"
                Case 279
                    strValores = "1.2, 2, '203.09', 'Cobros anticipados a corto plazo', 'Factoraje financiero cobrados por anticipado a corto plazo nacional', '0'"
                Case 280
                    strValores = "1.2, 2, '203.10', 'Cobros anticipados a corto plazo', 'Factoraje financiero cobrados por anticipado a corto plazo extranjero', '0'"
                Case 281
                    strValores = "1.2, 2, '203.11', 'Cobros anticipados a corto plazo', 'Factoraje financiero cobrados por anticipado a corto plazo nacional parte relacionada', '0'"
                Case 282
                    strValores = "1.2, 2, '203.12', 'Cobros anticipados a corto plazo', 'Factoraje financiero cobrados por anticipado a corto plazo extranjero parte relacionada', '0'"
                Case 283
                    strValores = "1.2, 2, '203.13', 'Cobros anticipados a corto plazo', 'Arrendamiento financiero cobrados por anticipado a corto plazo nacional', '0'"
                Case 284
                    strValores = "1.2, 2, '203.14', 'Cobros anticipados a corto plazo', 'Arrendamiento financiero cobrados por anticipado a corto plazo extranjero', '0'"
                Case 285
                    strValores = "1.2, 2, '203.15', 'Cobros anticipados a corto plazo', 'Arrendamiento financiero cobrados por anticipado a corto plazo nacional parte relacionada', '0'"
                Case 286
                    strValores = "1.2, 2, '203.16', 'Cobros anticipados a corto plazo', 'Arrendamiento financiero cobrados por anticipado a corto plazo extranjero parte relacionada', '0'"
                Case 287
                    strValores = "1.2, 2, '203.17', 'Cobros anticipados a corto plazo', 'Derechos fiduciarios', '0'"
                Case 288
                    strValores = "1.2, 2, '203.18', 'Cobros anticipados a corto plazo', 'Otros cobros anticipados', '0'"
                Case 289
                    strValores = "1.2, 1, '204', 'Instrumentos financieros a corto plazo', 'Instrumentos financieros a corto plazo', '0'"
                Case 290
                    strValores = "1.2, 2, '204.01', 'Instrumentos financieros a corto plazo', 'Instrumentos financieros a corto plazo', '0'"
                ' '39' and '39.1' go to '205' and '205.01', and '39.3' goes to '205.06'. No row of
                ' this group carries '39.2'.
                Case 291
                    strValores = "1.2, 1, '205', 'Acreedores diversos a corto plazo', 'Acreedores diversos a corto plazo', '39'"
                Case 292
                    strValores = "1.2, 2, '205.01', 'Acreedores diversos a corto plazo', 'Socios, accionistas o representante legal', '39.1'"
                Case 293
                    strValores = "1.2, 2, '205.02', 'Acreedores diversos a corto plazo', 'Acreedores diversos a corto plazo nacional', '0'"
                Case 294
                    strValores = "1.2, 2, '205.03', 'Acreedores diversos a corto plazo', 'Acreedores diversos a corto plazo extranjero', '0'"
                Case 295
                    strValores = "1.2, 2, '205.04', 'Acreedores diversos a corto plazo', 'Acreedores diversos a corto plazo nacional parte relacionada', '0'"
                Case 296
                    strValores = "1.2, 2, '205.05', 'Acreedores diversos a corto plazo', 'Acreedores diversos a corto plazo extranjero parte relacionada', '0'"
                Case 297
                    strValores = "1.2, 2, '205.06', 'Acreedores diversos a corto plazo', 'Otros acreedores diversos a corto plazo', '39.3'"
                ' '40' and '40.1' go to '206' and '206.01'. '206.02' to '206.05' carry '0'.
                Case 298
                    strValores = "1.2, 1, '206', 'Anticipo de cliente', 'Anticipo de cliente', '40'"
                Case 299
                    strValores = "1.2, 2, '206.01', 'Anticipo de cliente', 'Anticipo de cliente nacional', '40.1'"
                Case 300
                    strValores = "1.2, 2, '206.02', 'Anticipo de cliente', 'Anticipo de cliente extranjero', '0'"
                Case 301
                    strValores = "1.2, 2, '206.03', 'Anticipo de cliente', 'Anticipo de cliente nacional parte relacionada', '0'"
                Case 302
                    strValores = "1.2, 2, '206.04', 'Anticipo de cliente', 'Anticipo de cliente extranjero parte relacionada', '0'"
                Case 303
                    strValores = "1.2, 2, '206.05', 'Anticipo de cliente', 'Otros anticipos de clientes', '0'"
                ' Cases 304 to 312 are three groups of three, '207', '208' and '209'. Each maps
                ' the old codes 'n', 'n.1' and 'n.2' for n = 41, 42 and 43 in order. For example,
                ' '42.2' becomes '208.02'.
                Case 304
                    strValores = "1.2, 1, '207', 'Impuestos trasladados', 'Impuestos trasladados', '41'"
                Case 305
                    strValores = "1.2, 2, '207.01', 'Impuestos trasladados', 'IVA trasladado', '41.1'"
                Case 306
                    strValores = "1.2, 2, '207.02', 'Impuestos trasladados', 'IEPS trasladado', '41.2'"
                Case 307
                    strValores = "1.2, 1, '208', 'Impuestos trasladados cobrados', 'Impuestos trasladados cobrados', '42'"
                Case 308
                    strValores = "1.2, 2, '208.01', 'Impuestos trasladados cobrados', 'IVA trasladado cobrado', '42.1'"
                Case 309
                    strValores = "1.2, 2, '208.02', 'Impuestos trasladados cobrados', 'IEPS trasladado cobrado', '42.2'"
                Case 310
                    strValores = "1.2, 1, '209', 'Impuestos trasladados no cobrados', 'Impuestos trasladados no cobrados', '43'"
                Case 311
                    strValores = "1.2, 2, '209.01', 'Impuestos trasladados no cobrados', 'IVA trasladado no cobrado', '43.1'"
                Case 312
                    strValores = "1.2, 2, '209.02', 'Impuestos trasladados no cobrados', 'IEPS trasladado no cobrado', '43.2'"
                ' The payroll provision groups '210', '211' and '212', Cases 313 to 326, all carry
                ' '0'.
                Case 313
                    strValores = "1.2, 1, '210', 'Provisión de sueldos y salarios por pagar', 'Provisión de sueldos y salarios por pagar', '0'"
                Case 314
                    strValores = "1.2, 2, '210.01', 'Provisión de sueldos y salarios por pagar', 'Provisión de sueldos y salarios por pagar', '0'"
                Case 315
                    strValores = "1.2, 2, '210.02', 'Provisión de sueldos y salarios por pagar', 'Provisión de vacaciones por pagar', '0'"
                Case 316
                    strValores = "1.2, 2, '210.03', 'Provisión de sueldos y salarios por pagar', 'Provisión de aguinaldo por pagar', '0'"
                Case 317
                    strValores = "1.2, 2, '210.04', 'Provisión de sueldos y salarios por pagar', 'Provisión de fondo de ahorro por pagar', '0'"
                Case 318
                    strValores = "1.2, 2, '210.05', 'Provisión de sueldos y salarios por pagar', 'Provisión de asimilados a salarios por pagar', '0'"
                Case 319
                    strValores = "1.2, 2, '210.06', 'Provisión de sueldos y salarios por pagar', 'Provisión de anticipos o remanentes por distribuir', '0'"
                Case 320
                    strValores = "1.2, 2, '210.07', 'Provisión de sueldos y salarios por pagar', 'Provisión de otros sueldos y salarios por pagar', '0'"
                Case 321
                    strValores = "1.2, 1, '211', 'Provisión de contribuciones de seguridad social por pagar', 'Provisión de contribuciones de seguridad social por pagar', '0'"
                Case 322
                    strValores = "1.2, 2, '211.01', 'Provisión de contribuciones de seguridad social por pagar', 'Provisión de IMSS patronal por pagar', '0'"
                Case 323
                    strValores = "1.2, 2, '211.02', 'Provisión de contribuciones de seguridad social por pagar', 'Provisión de SAR por pagar', '0'"
                Case 324
                    strValores = "1.2, 2, '211.03', 'Provisión de contribuciones de seguridad social por pagar', 'Provisión de infonavit por pagar', '0'"
                Case 325
                    strValores = "1.2, 1, '212', 'Provisión de impuesto estatal sobre nómina por pagar', 'Provisión de impuesto estatal sobre nómina por pagar', '0'"
                Case 326
                    strValores = "1.2, 2, '212.01', 'Provisión de impuesto estatal sobre nómina por pagar', 'Provisión de impuesto estatal sobre nómina por pagar', '0'"
                ' '44.1' to '44.3' map in order to '213.01' to '213.03'. After that, '44.6',
                ' '44.8' and '44.7' go to '213.05', '213.06' and '213.07'. '44.4' goes outside
                ' this group to '215.01' in Case 338.
                Case 327
                    strValores = "1.2, 1, '213', 'Impuestos y derechos por pagar', 'Impuestos y derechos por pagar', '44'"
                Case 328
                    strValores = "1.2, 2, '213.01', 'Impuestos y derechos por pagar', 'IVA por pagar', '44.1'"
                Case 329
                    strValores = "1.2, 2, '213.02', 'Impuestos y derechos por pagar', 'IEPS por pagar', '44.2'"
                Case 330
                    strValores = "1.2, 2, '213.03', 'Impuestos y derechos por pagar', 'ISR por pagar', '44.3'"
                Case 331
                    strValores = "1.2, 2, '213.04', 'Impuestos y derechos por pagar', 'Impuesto estatal sobre nómina por pagar', '0'"
                Case 332
                    strValores = "1.2, 2, '213.05', 'Impuestos y derechos por pagar', 'Impuesto estatal y municipal por pagar', '44.6'"
                Case 333
                    strValores = "1.2, 2, '213.06', 'Impuestos y derechos por pagar', 'Derechos por pagar', '44.8'"
                Case 334
                    strValores = "1.2, 2, '213.07', 'Impuestos y derechos por pagar', 'Otros impuestos por pagar', '44.7'"
                ' '214' and '214.01' carry '0'. In the next group the header '215' carries '0'
                ' while its first subcode '215.01' carries '44.4', so the header itself receives
                ' no remapped account.
                Case 335
                    strValores = "1.2, 1, '214', 'Dividendos por pagar', 'Dividendos por pagar', '0'"
                Case 336
                    strValores = "1.2, 2, '214.01', 'Dividendos por pagar', 'Dividendos por pagar', '0'"
                Case 337
                    strValores = "1.2, 1, '215', 'PTU por pagar', 'PTU por pagar', '0'"
                Case 338
                    strValores = "1.2, 2, '215.01', 'PTU por pagar', 'PTU por pagar', '44.4'"
                Case 339
                    strValores = "1.2, 2, '215.02', 'PTU por pagar', 'PTU por pagar de ejercicios anteriores', '0'"
                Case 340
                    strValores = "1.2, 2, '215.03', 'PTU por pagar', 'Provisión de PTU por pagar', '0'"
                ' '45.1' maps to '216.01'. '45.3', '45.4' and '45.5' go to '216.03', '216.04' and
                ' '216.05', '45.2' goes to '216.10' and '45.6' to '216.12'.
                Case 341
                    strValores = "1.2, 1, '216', 'Impuestos retenidos', 'Impuestos retenidos', '45'"
                Case 342
                    strValores = "1.2, 2, '216.01', 'Impuestos retenidos', 'Impuestos retenidos de ISR por sueldos y salarios', '45.1'"
                Case 343
                    strValores = "1.2, 2, '216.02', 'Impuestos retenidos', 'Impuestos retenidos de ISR por asimilados a salarios', '0'"
                Case 344
                    strValores = "1.2, 2, '216.03', 'Impuestos retenidos', 'Impuestos retenidos de ISR por arrendamiento', '45.3'"
                Case 345
                    strValores = "1.2, 2, '216.04', 'Impuestos retenidos', 'Impuestos retenidos de ISR por servicios profesionales', '45.4'"
                Case 346
                    strValores = "1.2, 2, '216.05', 'Impuestos retenidos', 'Impuestos retenidos de ISR por dividendos', '45.5'"
                Case 347
                    strValores = "1.2, 2, '216.06', 'Impuestos retenidos', 'Impuestos retenidos de ISR por intereses', '0'"
                Case 348
                    strValores = "1.2, 2, '216.07', 'Impuestos retenidos', 'Impuestos retenidos de ISR por pagos al extranjero', '0'"
                Case 349
                    strValores = "1.2, 2, '216.08', 'Impuestos retenidos', 'Impuestos retenidos de ISR por venta de acciones', '0'"
                Case 350
                    strValores = "1.2, 2, '216.09', 'Impuestos retenidos', 'Impuestos retenidos de ISR por venta de partes sociales', '0'"
                Case 351
                    strValores = "1.2, 2, '216.10', 'Impuestos retenidos', 'Impuestos retenidos de IVA', '45.2'"
                Case 352
                    strValores = "1.2, 2, '216.11', 'Impuestos retenidos', 'Retenciones de IMSS a los trabajadores', '0'"
                Case 353
                    strValores = "1.2, 2, '216.12', 'Impuestos retenidos', 'Otras impuestos retenidos', '45.6'"
                ' '46' and '47', each with its '.1' subcode, map to '217' and '217.01' and to
                ' '218' and '218.01'.
                Case 354
                    strValores = "1.2, 1, '217', 'Pagos realizados por cuenta de terceros', 'Pagos realizados por cuenta de terceros', '46'"
                Case 355
                    strValores = "1.2, 2, '217.01', 'Pagos realizados por cuenta de terceros', 'Pagos realizados por cuenta de terceros', '46.1'"
                Case 356
                    strValores = "1.2, 1, '218', 'Otros pasivos a corto plazo', 'Otros pasivos a corto plazo', '47'"
                Case 357
                    strValores = "1.2, 2, '218.01', 'Otros pasivos a corto plazo', 'Otros pasivos a corto plazo', '47.1'"
                ' rowNo 358 starts the long-term liability rows with the Nivel 0 header '200.02',
                ' which carries '0' like every other header.
                Case 358
                    strValores = "1.2, 0, '200.02', 'Otros pasivos a corto plazo', 'Pasivo a largo plazo', '0'"
                ' '48' and '48.1' map to '251' and '251.01'. '48.2' maps to '251.04' and '48.3' to
                ' '251.06'.
                Case 359
                    strValores = "1.2, 1, '251', 'Acreedores diversos a largo plazo', 'Acreedores diversos a largo plazo', '48'"
                Case 360
                    strValores = "1.2, 2, '251.01', 'Acreedores diversos a largo plazo', 'Socios, accionistas o representante legal', '48.1'"
                Case 361
                    strValores = "1.2, 2, '251.02', 'Acreedores diversos a largo plazo', 'Acreedores diversos a largo plazo nacional', '0'"
                Case 362
                    strValores = "1.2, 2, '251.03', 'Acreedores diversos a largo plazo', 'Acreedores diversos a largo plazo extranjero', '0'"
                Case 363
                    strValores = "1.2, 2, '251.04', 'Acreedores diversos a largo plazo', 'Acreedores diversos a largo plazo nacional parte relacionada', '48.2'"
                Case 364
                    strValores = "1.2, 2, '251.05', 'Acreedores diversos a largo plazo', 'Acreedores diversos a largo plazo extranjero parte relacionada', '0'"
                Case 365
                    strValores = "1.2, 2, '251.06', 'Acreedores diversos a largo plazo', 'Otros acreedores diversos a largo plazo', '48.3'"
                ' '49.2' maps to '252.01' and '49.1' to '252.03', the same reversal as '38.2' and
                ' '38.1' in the short-term group. '49.3', '49.4' and '49.5' then go to '252.05',
                ' '252.07' and '252.11'.
                Case 366
                    strValores = "1.2, 1, '252', 'Cuentas por pagar a largo plazo', 'Cuentas por pagar a largo plazo', '49'"
                Case 367
                    strValores = "1.2, 2, '252.01', 'Cuentas por pagar a largo plazo', 'Documentos bancarios y financieros por pagar a largo plazo nacional', '49.2'"
                Case 368
                    strValores = "1.2, 2, '252.02', 'Cuentas por pagar a largo plazo', 'Documentos bancarios y financieros por pagar a largo plazo extranjero', '0'"
                Case 369
                    strValores = "1.2, 2, '252.03', 'Cuentas por pagar a largo plazo', 'Documentos y cuentas por pagar a largo plazo nacional', '49.1'"
                Case 370
                    strValores = "1.2, 2, '252.04', 'Cuentas por pagar a largo plazo', 'Documentos y cuentas por pagar a largo plazo extranjero', '0'"
                Case 371
                    strValores = "1.2, 2, '252.05', 'Cuentas por pagar a largo plazo', 'Documentos y cuentas por pagar a largo plazo nacional parte relacionada', '49.3'"
                Case 372
                    strValores = "1.2, 2, '252.06', 'Cuentas por pagar a largo plazo', 'Documentos y cuentas por pagar a largo plazo extranjero parte relacionada', '0'"
                Case 373
                    strValores = "1.2, 2, '252.07', 'Cuentas por pagar a largo plazo', 'Hipotecas por pagar a largo plazo nacional', '49.4'"
                Case 374
                    strValores = "1.2, 2, '252.08', 'Cuentas por pagar a largo plazo', 'Hipotecas por pagar a largo plazo extranjero', '0'"
                Case 375
                    strValores = "1.2, 2, '252.09', 'Cuentas por pagar a largo plazo', 'Hipotecas por pagar a largo plazo nacional parte relacionada', '0'"
                Case 376
                    strValores = "1.2, 2, '252.10', 'Cuentas por pagar a largo plazo', 'Hipotecas por pagar a largo plazo extranjero parte relacionada', '0'"
                Case 377
                    strValores = "1.2, 2, '252.11', 'Cuentas por pagar a largo plazo', 'Intereses por pagar a largo plazo nacional', '49.5'"
                Case 378
                    strValores = "1.2, 2, '252.12', 'Cuentas por pagar a largo plazo', 'Intereses por pagar a largo plazo extranjero', '0'"
                Case 379
                    strValores = "1.2, 2, '252.13', 'Cuentas por pagar a largo plazo', 'Intereses por pagar a largo plazo nacional parte relacionada', '0'"
                Case 380
                    strValores = "1.2, 2, '252.14', 'Cuentas por pagar a largo plazo', 'Intereses por pagar a largo plazo extranjero parte relacionada', '0'"
                Case 381
                    strValores = "1.2, 2, '252.15', 'Cuentas por pagar a largo plazo', 'Dividendos por pagar nacionales', '0'"
                Case 382
                    strValores = "1.2, 2, '252.16', 'Cuentas por pagar a largo plazo', 'Dividendos por pagar extranjeros', '0'"
                Case 383
                    strValores = "1.2, 2, '252.17', 'Cuentas por pagar a largo plazo', 'Otras cuentas y documentos por pagar a largo plazo', '0'"
                ' '50.1', '50.2', '50.3' and '50.4' map to '253.01', '253.05', '253.09' and
                ' '253.18'.
                Case 384
                    strValores = "1.2, 1, '253', 'Cobros anticipados a largo plazo', 'Cobros anticipados a largo plazo', '50'"
                Case 385
                    strValores = "1.2, 2, '253.01', 'Cobros anticipados a largo plazo', 'Rentas cobradas por anticipado a largo plazo nacional', '50.1'"
                Case 386
                    strValores = "1.2, 2, '253.02', 'Cobros anticipados a largo plazo', 'Rentas cobradas por anticipado a largo plazo extranjero', '0'"
                Case 387
                    strValores = "1.2, 2, '253.03', 'Cobros anticipados a largo plazo', 'Rentas cobradas por anticipado a largo plazo nacional parte relacionada', '0'"
                Case 388
                    strValores = "1.2, 2, '253.04', 'Cobros anticipados a largo plazo', 'Rentas cobradas por anticipado a largo plazo extranjero parte relacionada', '0'"
                Case 389
                    strValores = "1.2, 2, '253.05', 'Cobros anticipados a largo plazo', 'Intereses cobrados por anticipado a largo plazo nacional', '50.2'"
                Case 390
                    strValores = "1.2, 2, '253.06', 'Cobros anticipados a largo plazo', 'Intereses cobrados por anticipado a largo plazo extranjero', '0'"
                Case 391
                    strValores = "1.2, 2, '253.07', 'Cobros anticipados a largo plazo', 'Intereses cobrados por anticipado a largo plazo nacional parte relacionada', '0'"
                Case 392
                    strValores = "1.2, 2, '253.08', 'Cobros anticipados a largo plazo', 'Intereses cobrados por anticipado a largo plazo extranjero parte relacionada', '0'"
                Case 393
                    strValores = "1.2, 2, '253.09', 'Cobros anticipados a largo plazo', 'Factoraje financiero cobrados por anticipado a largo plazo nacional', '50.3'"
                Case 394
                    strValores = "1.2, 2, '253.10', 'Cobros anticipados a largo plazo', 'Factoraje financiero cobrados por anticipado a largo plazo extranjero', '0'"
                Case 395
                    strValores = "1.2, 2, '253.11', 'Cobros anticipados a largo plazo', 'Factoraje financiero cobrados por anticipado a largo plazo nacional parte relacionada', '0'"
                Case 396
                    strValores = "1.2, 2, '253.12', 'Cobros anticipados a largo plazo', 'Factoraje financiero cobrados por anticipado a largo plazo extranjero parte relacionada', '0'"
                Case 397
                    strValores = "1.2, 2, '253.13', 'Cobros anticipados a largo plazo', 'Arrendamiento financiero cobrados por anticipado a largo plazo nacional', '0'"
                Case 398
                    strValores = "1.2, 2, '253.14', 'Cobros anticipados a largo plazo', 'Arrendamiento financiero cobrados por anticipado a largo plazo extranjero', '0'"
                Case 399
                    strValores = "1.2, 2, '253.15', 'Cobros anticipados a largo plazo', 'Arrendamiento financiero cobrados por anticipado a largo plazo nacional parte relacionada', '0'"
                Case 400
                    strValores = "1.2, 2, '253.16', 'Cobros anticipados a largo plazo', 'Arrendamiento financiero cobrados por anticipado a largo plazo extranjero parte relacionada', '0'"
                Case 401
                    strValores = "1.2, 2, '253.17', 'Cobros anticipados a largo plazo', 'Derechos fiduciarios', '0'"
                Case 402
                    strValores = "1.2, 2, '253.18', 'Cobros anticipados a largo plazo', 'Otros cobros anticipados', '50.4'"
                ' Cases 403 to 406 carry '0'. Case 407 then maps '51' and '51.1' to '256' and
                ' '256.01', and Cases 409 to 418 carry '0' again.
                Case 403
                    strValores = "1.2, 1, '254', 'Instrumentos financieros a largo plazo', 'Instrumentos financieros a largo plazo', '0'"
                Case 404
                    strValores = "1.2, 2, '254.01', 'Instrumentos financieros a largo plazo', 'Instrumentos financieros a largo plazo', '0'"
                Case 405
                    strValores = "1.2, 1, '255', 'Pasivos por beneficios a los empleados a largo plazo', 'Pasivos por beneficios a los empleados a largo plazo', '0'"
                Case 406
                    strValores = "1.2, 2, '255.01', 'Pasivos por beneficios a los empleados a largo plazo', 'Pasivos por beneficios a los empleados a largo plazo', '0'"
                Case 407
                    strValores = "1.2, 1, '256', 'Otros pasivos a largo plazo', 'Otros pasivos a largo plazo', '51'"
                Case 408
                    strValores = "1.2, 2, '256.01', 'Otros pasivos a largo plazo', 'Otros pasivos a largo plazo', '51.1'"
                Case 409
                    strValores = "1.2, 1, '257', 'Participación de los trabajadores en las utilidades diferida', 'Participación de los trabajadores en las utilidades diferida', '0'"
                Case 410
                    strValores = "1.2, 2, '257.01', 'Participación de los trabajadores en las utilidades diferida', 'Participación de los trabajadores en las utilidades diferida', '0'"
                Case 411
                    strValores = "1.2, 1, '258', 'Obligaciones contraídas de fideicomisos', 'Obligaciones contraídas de fideicomisos', '0'"
                Case 412
                    strValores = "1.2, 2, '258.01', 'Obligaciones contraídas de fideicomisos', 'Obligaciones contraídas de fideicomisos', '0'"
                ' This '259' row has the same name as '185' from Case 225 but carries '0'. An
                ' account coded '34' is mapped only to '185', never to '259'.
                Case 413
                    strValores = "1.2, 1, '259', 'Impuestos diferidos', 'Impuestos diferidos', '0'"
                Case 414
                    strValores = "1.2, 2, '259.01', 'Impuestos diferidos', 'ISR diferido', '0'"
                Case 415
                    strValores = "1.2, 2, '259.02', 'Impuestos diferidos', 'ISR por dividendo diferido', '0'"
                Case 416
                    strValores = "1.2, 2, '259.03', 'Impuestos diferidos', 'Otros impuestos diferidos', '0'"
                Case 417
                    strValores = "1.2, 1, '260', 'Pasivos diferidos', 'Pasivos diferidos', '0'"
                Case 418
                    strValores = "1.2, 2, '260.01', 'Pasivos diferidos', 'Pasivos diferidos', '0'"
                ' rowNo 419 opens the equity rows with the header '300', so the liability part of
                ' the list spans Cases 250 to 418.
                Case 419
                    strValores = "1.2, 0, '300', 'Capital contable', 'Capital contable', '0'"
                ' '52.1' to '52.3' keep their order in '301.01' to '301.03'. '301.04' and '301.05'
                ' carry '0'.
                Case 420
                    strValores = "1.2, 1, '301', 'Capital social', 'Capital social', '52'"
                Case 421
                    strValores = "1.2, 2, '301.01', 'Capital social', 'Capital fijo', '52.1'"
                Case 422
                    strValores = "1.2, 2, '301.02', 'Capital social', 'Capital variable', '52.2'"
                Case 423
                    strValores = "1.2, 2, '301.03', 'Capital social', 'Aportaciones para futuros aumentos de capital', '52.3'"
                Case 424
                    strValores = "1.2, 2, '301.04', 'Capital social', 'Prima en suscripción de acciones', '0'"
                Case 425
                    strValores = "1.2, 2, '301.05', 'Capital social', 'Prima en suscripción de partes sociales', '0'"
                ' '302' and its three subcodes carry '0'. At this pass the status label reads
                ' '...v 1.75.0426'.
                Case 426
                    strValores = "1.2, 1, '302', 'Patrimonio', 'Patrimonio', '0'"
                Case 427
                    strValores = "1.2, 2, '302.01', 'Patrimonio', 'Patrimonio', '0'"
                Case 428
                    strValores = "1.2, 2, '302.02', 'Patrimonio', 'Aportación patrimonial', '0'"
                Case 429
                    strValores = "1.2, 2, '302.03', 'Patrimonio', 'Déficit o remanente del ejercicio', '0'"
                Case 430
                    strValores = "1.2, 1, '303', 'Reserva legal', 'Reserva legal', '53'"
                Case 431
                    strValores = "1.2, 2, '303.01', 'Reserva legal', 'Reserva legal', '53.1'"
                ' The equity results are swapped against the old numbering: '55' maps to '304'
                ' here and '54' maps to '305' in Case 437. In each group '.1' and '.2' go to '.01'
                ' and '.02'.
                Case 432
                    strValores = "1.2, 1, '304', 'Resultado de ejercicios anteriores', 'Resultado de ejercicios anteriores', '55'"
                Case 433
                    strValores = "1.2, 2, '304.01', 'Resultado de ejercicios anteriores', 'Utilidad de ejercicios anteriores', '55.1'"
                Case 434
                    strValores = "1.2, 2, '304.02', 'Resultado de ejercicios anteriores', 'Pérdida de ejercicios anteriores', '55.2'"
                Case 435
                    strValores = "1.2, 2, '304.03', 'Resultado de ejercicios anteriores', 'Resultado integral de ejercicios anteriores', '0'"
                Case 436
                    strValores = "1.2, 2, '304.04', 'Resultado de ejercicios anteriores', 'Déficit o remanente de ejercicio anteriores', '0'"
                Case 437
                    strValores = "1.2, 1, '305', 'Resultado del ejercicio', 'Resultado del ejercicio', '54'"
                Case 438
                    strValores = "1.2, 2, '305.01', 'Resultado del ejercicio', 'Utilidad del ejercicio', '54.1'"
                Case 439
                    strValores = "1.2, 2, '305.02', 'Resultado del ejercicio', 'Pérdida del ejercicio', '54.2'"
                Case 440
                    strValores = "1.2, 2, '305.03', 'Resultado del ejercicio', 'Resultado integral', '0'"
                ' '56' and '56.1' map to '306' and '306.01', the last rows of the equity section.
                Case 441
                    strValores = "1.2, 1, '306', 'Otras cuentas de capital', 'Otras cuentas de capital', '56'"
                Case 442
                    strValores = "1.2, 2, '306.01', 'Otras cuentas de capital', 'Otras cuentas de capital', '56.1'"
                ' The header '400' carries '0'. The '401' group inserted next uses suffixes '.01'
                ' to '.41', and '.04' to '.06' are supplied by Cases 1076 to 1078 at the end.
                Case 443
                    strValores = "1.2, 0, '400', 'Ingresos', 'Ingresos', '0'"
                Case 444
                    strValores = "1.2, 1, '401', 'Ingresos', 'Ingresos', '57'"
                Case 445
                    strValores = "1.2, 2, '401.01', 'Ingresos', 'Ventas y/o servicios gravados a la tasa general', '0'"
                ' '57.1' to '57.6' land on '401.02', '401.03', '401.08', '401.09', '401.11' and
                ' '401.12'. The rows '401.01', '401.07' and '401.10' carry '0'.
                Case 446
                    strValores = "1.2, 2, '401.02', 'Ingresos', 'Ventas y/o servicios gravados a la tasa general de contado', '57.1'"
                Case 447
                    strValores = "1.2, 2, '401.03', 'Ingresos', 'Ventas y/o servicios gravados a la tasa general a crédito', '57.2'"
                ' The '%' sits inside a quoted SQL literal, so it is stored as an ordinary
                ' character. The Select filter uses only the code piece, so the name never enters
                ' that filter.
                Case 448
                    strValores = "1.2, 2, '401.07', 'Ingresos', 'Ventas y/o servicios gravados al 0%', '0'"
                Case 449
                    strValores = "1.2, 2, '401.08', 'Ingresos', 'Ventas y/o servicios gravados al 0% de contado', '57.3'"
                Case 450
                    strValores = "1.2, 2, '401.09', 'Ingresos', 'Ventas y/o servicios gravados al 0% a crédito', '57.4'"
                Case 451
                    strValores = "1.2, 2, '401.10', 'Ingresos', 'Ventas y/o servicios exentos', '0'"
                Case 452
                    strValores = "1.2, 2, '401.11', 'Ingresos', 'Ventas y/o servicios exentos de contado', '57.5'"
                Case 453
                    strValores = "1.2, 2, '401.12', 'Ingresos', 'Ventas y/o servicios exentos a crédito', '57.6'"
                Case 454
                    strValores = "1.2, 2, '401.13', 'Ingresos', 'Ventas y/o servicios gravados a la tasa general nacionales partes relacionadas', '0'"
                Case 455
                    strValores = "1.2, 2, '401.14', 'Ingresos', 'Ventas y/o servicios gravados a la tasa general extranjeros partes relacionadas', '0'"
                Case 456
                    strValores = "1.2, 2, '401.15', 'Ingresos', 'Ventas y/o servicios gravados al 0% nacionales partes relacionadas', '0'"
                Case 457
                    strValores = "1.2, 2, '401.16', 'Ingresos', 'Ventas y/o servicios gravados al 0% extranjeros partes relacionadas', '0'"
                Case 458
                    strValores = "1.2, 2, '401.17', 'Ingresos', 'Ventas y/o servicios exentos nacionales partes relacionadas', '0'"
                Case 459
                    strValores = "1.2, 2, '401.18', 'Ingresos', 'Ventas y/o servicios exentos extranjeros partes relacionadas', '0'"
                Case 460
                    strValores = "1.2, 2, '401.19', 'Ingresos', 'Ingresos por servicios administrativos', '0'"
                Case 461
                    strValores = "1.2, 2, '401.20', 'Ingresos', 'Ingresos por servicios administrativos nacionales partes relacionadas', '0'"
                Case 462
                    strValores = "1.2, 2, '401.21', 'Ingresos', 'Ingresos por servicios administrativos extranjeros partes relacionadas', '0'"
                Case 463
                    strValores = "1.2, 2, '401.22', 'Ingresos', 'Ingresos por servicios profesionales', '0'"
                Case 464
                    strValores = "1.2, 2, '401.23', 'Ingresos', 'Ingresos por servicios profesionales nacionales partes relacionadas', '0'"
                Case 465
                    strValores = "1.2, 2, '401.24', 'Ingresos', 'Ingresos por servicios profesionales extranjeros partes relacionadas', '0'"
                Case 466
                    strValores = "1.2, 2, '401.25', 'Ingresos', 'Ingresos por arrendamiento', '0'"
                Case 467
                    strValores = "1.2, 2, '401.26', 'Ingresos', 'Ingresos por arrendamiento nacionales partes relacionadas', '0'"
                Case 468
                    strValores = "1.2, 2, '401.27', 'Ingresos', 'Ingresos por arrendamiento extranjeros partes relacionadas', '0'"
                Case 469
                    strValores = "1.2, 2, '401.28', 'Ingresos', 'Ingresos por exportación', '0'"
                Case 470
                    strValores = "1.2, 2, '401.29', 'Ingresos', 'Ingresos por comisiones', '0'"
                Case 471
                    strValores = "1.2, 2, '401.30', 'Ingresos', 'Ingresos por maquila', '0'"
                Case 472
                    strValores = "1.2, 2, '401.31', 'Ingresos', 'Ingresos por coordinados', '0'"
                Case 473
                    strValores = "1.2, 2, '401.32', 'Ingresos', 'Ingresos por regalías', '0'"
                Case 474
                    strValores = "1.2, 2, '401.33', 'Ingresos', 'Ingresos por asistencia técnica', '0'"
                Case 475
                    strValores = "1.2, 2, '401.34', 'Ingresos', 'Ingresos por donativos', '0'"
                Case 476
                    strValores = "1.2, 2, '401.35', 'Ingresos', 'Ingresos por intereses (actividad propia)', '0'"
                Case 477
                    strValores = "1.2, 2, '401.36', 'Ingresos', 'Ingresos de copropiedad', '0'"
                Case 478
                    strValores = "1.2, 2, '401.37', 'Ingresos', 'Ingresos por fideicomisos', '0'"
                Case 479
                    strValores = "1.2, 2, '401.38', 'Ingresos', 'Ingresos por factoraje financiero', '0'"
                Case 480
                    strValores = "1.2, 2, '401.39', 'Ingresos', 'Ingresos por arrendamiento financiero', '0'"
                Case 481
                    strValores = "1.2, 2, '401.40', 'Ingresos', 'Ingresos de extranjeros con establecimiento en el país', '0'"
                Case 482
                    strValores = "1.2, 2, '401.41', 'Ingresos', 'Otros ingresos propios', '0'"
                ' Here the TipoCuenta itself contains ", ", so Split cuts it into two pieces.
                ' arrValor(2) is still "'402'", because that cut comes after the code.
                Case 483
                    strValores = "1.2, 1, '402', 'Devoluciones, descuentos o bonificaciones sobre ingresos', 'Devoluciones, descuentos o bonificaciones sobre ingresos', '58'"
                ' '58' maps to '402' and '58.1' to '402.01'. '58.2' and '58.3' go to '402.03' and
                ' '402.04', and '402.02' is left to the row added by Case 1079 with '0'.
                Case 484
                    strValores = "1.2, 2, '402.01', 'Devoluciones, descuentos o bonificaciones sobre ingresos', 'Devoluciones, descuentos o bonificaciones sobre ventas y/o servicios a la tasa general', '58.1'"
                Case 485
                    strValores = "1.2, 2, '402.03', 'Devoluciones, descuentos o bonificaciones sobre ingresos', 'Devoluciones, descuentos o bonificaciones sobre ventas y/o servicios al 0%', '58.2'"
                Case 486
                    strValores = "1.2, 2, '402.04', 'Devoluciones, descuentos o bonificaciones sobre ingresos', 'Devoluciones, descuentos o bonificaciones sobre ventas y/o servicios exentos', '58.3'"
                Case 487
                    strValores = "1.2, 2, '402.05', 'Devoluciones, descuentos o bonificaciones sobre ingresos', 'Devoluciones, descuentos o bonificaciones de otros ingresos', '0'"
                ' The old code skips from '58.3' to '60' here. '60' and '60.1' map to '403' and
                ' '403.01'.
                Case 488
                    strValores = "1.2, 1, '403', 'Otros ingresos', 'Otros ingresos', '60'"
                Case 489
                    strValores = "1.2, 2, '403.01', 'Otros ingresos', 'Otros Ingresos', '60.1'"
                Case 490
                    strValores = "1.2, 2, '403.02', 'Otros ingresos', 'Otros ingresos nacionales parte relacionada', '0'"
                Case 491
                    strValores = "1.2, 2, '403.03', 'Otros ingresos', 'Otros ingresos extranjeros parte relacionada', '0'"
                Case 492
                    strValores = "1.2, 2, '403.04', 'Otros ingresos', 'Ingresos por operaciones discontinuas', '0'"
                Case 493
                    strValores = "1.2, 2, '403.05', 'Otros ingresos', 'Ingresos por condonación de adeudo', '0'"
                ' The header '500' opens the cost rows. '61' and '61.1' map to '501' and '501.01'
                ' in the next two rows.
                Case 494
                    strValores = "1.2, 0, '500', 'Costos', 'Costos', '0'"
                Case 495
                    strValores = "1.2, 1, '501', 'Costo de venta y/o servicio', 'Costo de venta y/o servicio', '61'"
                Case 496
                    strValores = "1.2, 2, '501.01', 'Costo de venta y/o servicio', 'Costo de venta', '61.1'"
                Case 497
                    strValores = "1.2, 2, '501.02', 'Costo de venta y/o servicio', 'Costo de servicios (Mano de obra)', '0'"
                Case 498
                    strValores = "1.2, 2, '501.03', 'Costo de venta y/o servicio', 'Materia prima directa utilizada para la producción', '0'"
                Case 499
                    strValores = "1.2, 2, '501.04', 'Costo de venta y/o servicio', 'Materia prima consumida en el proceso productivo', '0'"
                Case 500
                    strValores = "1.2, 2, '501.05', 'Costo de venta y/o servicio', 'Mano de obra directa consumida', '0'"
                Case 501
                    strValores = "1.2, 2, '501.06', 'Costo de venta y/o servicio', 'Mano de obra directa', '0'"
                Case 502
                    strValores = "1.2, 2, '501.07', 'Costo de venta y/o servicio', 'Cargos indirectos de producción', '0'"
                Case 503
                    strValores = "1.2, 2, '501.08', 'Costo de venta y/o servicio', 'Otros conceptos de costo', '0'"
                ' '62' maps to '502', '62.1' to '502.01' and '62.2' to '502.03'. The related-party
                ' rows between and after them carry '0'.
                Case 504
                    strValores = "1.2, 1, '502', 'Compras', 'Compras', '62'"
                Case 505
                    strValores = "1.2, 2, '502.01', 'Compras', 'Compras nacionales', '62.1'"
                Case 506
                    strValores = "1.2, 2, '502.02', 'Compras', 'Compras nacionales parte relacionada', '0'"
                Case 507
                    strValores = "1.2, 2, '502.03', 'Compras', 'Compras de Importación', '62.2'"
                Case 508
                    strValores = "1.2, 2, '502.04', 'Compras', 'Compras de Importación partes relacionadas', '0'"
                ' '63' and '63.1' map to '503' and '503.01'. '64' goes to '504', and '64.1' goes
                ' to the group's last subcode '504.25' in Case 536.
                Case 509
                    strValores = "1.2, 1, '503', 'Devoluciones, descuentos o bonificaciones sobre compras', 'Devoluciones, descuentos o bonificaciones sobre compras', '63'"
                Case 510
                    strValores = "1.2, 2, '503.01', 'Devoluciones, descuentos o bonificaciones sobre compras', 'Devoluciones, descuentos o bonificaciones sobre compras', '63.1'"
                Case 511
                    strValores = "1.2, 1, '504', 'Otras cuentas de costos', 'Otras cuentas de costos', '64'"
                Case 512
                    strValores = "1.2, 2, '504.01', 'Otras cuentas de costos', 'Gastos indirectos de fabricación', '0'"
                Case 513
                    strValores = "1.2, 2, '504.02', 'Otras cuentas de costos', 'Gastos indirectos de fabricación de partes relacionadas nacionales', '0'"
                Case 514
                    strValores = "1.2, 2, '504.03', 'Otras cuentas de costos', 'Gastos indirectos de fabricación de partes relacionadas extranjeras', '0'"
                Case 515
                    strValores = "1.2, 2, '504.04', 'Otras cuentas de costos', 'Otras cuentas de costos incurridos', '0'"
                Case 516
                    strValores = "1.2, 2, '504.05', 'Otras cuentas de costos', 'Otras cuentas de costos incurridos con partes relacionadas nacionales', '0'"
                Case 517
                    strValores = "1.2, 2, '504.06', 'Otras cuentas de costos', 'Otras cuentas de costos incurridos con partes relacionadas extranjeras', '0'"
                Case 518
                    strValores = "1.2, 2, '504.07', 'Otras cuentas de costos', 'Depreciación de edificios', '0'"
                Case 519
                    strValores = "1.2, 2, '504.08', 'Otras cuentas de costos', 'Depreciación de maquinaria y equipo', '0'"
                Case 520
                    strValores = "1.2, 2, '504.09', 'Otras cuentas de costos', 'Depreciación de automóviles, autobuses, camiones de carga, tractocamiones, montacargas y remolques', '0'"
                Case 521
                    strValores = "1.2, 2, '504.10', 'Otras cuentas de costos', 'Depreciación de mobiliario y equipo de oficina', '0'"
                Case 522
                    strValores = "1.2, 2, '504.11', 'Otras cuentas de costos', 'Depreciación de equipo de cómputo', '0'"
                Case 523
                    strValores = "1.2, 2, '504.12', 'Otras cuentas de costos', 'Depreciación de equipo de comunicación', '0'"
                Case 524
                    strValores = "1.2, 2, '504.13', 'Otras cuentas de costos', 'Depreciación de activos biológicos, vegetales y semovientes', '0'"
                Case 525
                    strValores = "1.2, 2, '504.14', 'Otras cuentas de costos', 'Depreciación de otros activos fijos', '0'"
                Case 526
                    strValores = "1.2, 2, '504.15', 'Otras cuentas de costos', 'Depreciación de ferrocarriles', '0'"
                Case 527
                    strValores = "1.2, 2, '504.16', 'Otras cuentas de costos', 'Depreciación de embarcaciones', '0'"
                Case 528
                    strValores = "1.2, 2, '504.17', 'Otras cuentas de costos', 'Depreciación de aviones', '0'"
                Case 529
                    strValores = "1.2, 2, '504.18', 'Otras cuentas de costos', 'Depreciación de troqueles, moldes, matrices y herramental', '0'"
                Case 530
                    strValores = "1.2, 2, '504.19', 'Otras cuentas de costos', 'Depreciación de equipo de comunicaciones telefónicas', '0'"
                Case 531
                    strValores = "1.2, 2, '504.20', 'Otras cuentas de costos', 'Depreciación de equipo de comunicación satelital', '0'"
                Case 532
                    strValores = "1.2, 2, '504.21', 'Otras cuentas de costos', 'Depreciación de equipo de adaptaciones para personas con capacidades diferentes', '0'"
                Case 533
                    strValores = "1.2, 2, '504.22', 'Otras cuentas de costos', 'Depreciación de maquinaria y equipo de generación de energía de fuentes renovables o de sistemas de cogeneración de electricidad eficiente', '0'"
                Case 534
                    strValores = "1.2, 2, '504.23', 'Otras cuentas de costos', 'Depreciación de adaptaciones y mejoras', '0'"
                Case 535
                    strValores = "1.2, 2, '504.24', 'Otras cuentas de costos', 'Depreciación de otra maquinaria y equipo', '0'"
                Case 536
                    strValores = "1.2, 2, '504.25', 'Otras cuentas de costos', 'Otras cuentas de costos', '64.1'"
                ' '505' and its two subcodes carry '0'.
                Case 537
                    strValores = "1.2, 1, '505', 'Costo de activo fijo', 'Costo de activo fijo', '0'"
                Case 538
                    strValores = "1.2, 2, '505.01', 'Costo de activo fijo', 'Costo por venta de activo fijo', '0'"
                Case 539
                    strValores = "1.2, 2, '505.02', 'Costo de activo fijo', 'Costo por baja de activo fijo', '0'"
                ' The header '600' opens the expense rows at rowNo 540. The groups '601' to '604'
                ' that follow repeat many subcode names under different headers, but each row has
                ' its own CodAgrup, so no row is blocked by another's existence check.
                Case 540
                    strValores = "1.2, 0, '600', 'Gastos', 'Gastos', '0'"
                ' '65' maps to '601'. The subcodes '601.01' to '601.47' all carry '0'. The old
                ' '65.x' codes start at '601.48' in Case 589.
                Case 541
                    strValores = "1.2, 1, '601', 'Gastos generales', 'Gastos generales', '65'"
                Case 542
                    strValores = "1.2, 2, '601.01', 'Gastos generales', 'Sueldos y salarios', '0'"
                Case 543
                    strValores = "1.2, 2, '601.02', 'Gastos generales', 'Compensaciones', '0'"
                Case 544
                    strValores = "1.2, 2, '601.03', 'Gastos generales', 'Tiempos extras', '0'"
                Case 545
                    strValores = "1.2, 2, '601.04', 'Gastos generales', 'Premios de asistencia', '0'"
                Case 546
                    strValores = "1.2, 2, '601.05', 'Gastos generales', 'Premios de puntualidad', '0'"
                Case 547
                    strValores = "1.2, 2, '601.06', 'Gastos generales', 'Vacaciones', '0'"
                Case 548
                    strValores = "1.2, 2, '601.07', 'Gastos generales', 'Prima vacacional', '0'"
                Case 549
                    strValores = "1.2, 2, '601.08', 'Gastos generales', 'Prima dominical', '0'"
                Case 550
                    strValores = "1.2, 2, '601.09', 'Gastos generales', 'Días festivos', '0'"
                Case 551
                    strValores = "1.2, 2, '601.10', 'Gastos generales', 'Gratificaciones', '0'"
                Case 552
                    strValores = "1.2, 2, '601.11', 'Gastos generales', 'Primas de antigüedad', '0'"
                Case 553
                    strValores = "1.2, 2, '601.12', 'Gastos generales', 'Aguinaldo', '0'"
                Case 554
                    strValores = "1.2, 2, '601.13', 'Gastos generales', 'Indemnizaciones', '0'"
                Case 555
                    strValores = "1.2, 2, '601.14', 'Gastos generales', 'Destajo', '0'"
                Case 556
                    strValores = "1.2, 2, '601.15', 'Gastos generales', 'Despensa', '0'"
                Case 557
                    strValores = "1.2, 2, '601.16', 'Gastos generales', 'Transporte', '0'"
                Case 558
                    strValores = "1.2, 2, '601.17', 'Gastos generales', 'Servicio médico', '0'"
                Case 559
                    strValores = "1.2, 2, '601.18', 'Gastos generales', 'Ayuda en gastos funerarios', '0'"
                Case 560
                    strValores = "1.2, 2, '601.19', 'Gastos generales', 'Fondo de ahorro', '0'"
                Case 561
                    strValores = "1.2, 2, '601.20', 'Gastos generales', 'Cuotas sindicales', '0'"
                Case 562
                    strValores = "1.2, 2, '601.21', 'Gastos generales', 'PTU', '0'"
                Case 563
                    strValores = "1.2, 2, '601.22', 'Gastos generales', 'Estímulo al personal', '0'"
                Case 564
                    strValores = "1.2, 2, '601.23', 'Gastos generales', 'Previsión social', '0'"
                Case 565
                    strValores = "1.2, 2, '601.24', 'Gastos generales', 'Aportaciones para el plan de jubilación', '0'"
                Case 566
                    strValores = "1.2, 2, '601.25', 'Gastos generales', 'Otras prestaciones al personal', '0'"
                Case 567
                    strValores = "1.2, 2, '601.26', 'Gastos generales', 'Cuotas al IMSS', '0'"
                Case 568
                    strValores = "1.2, 2, '601.27', 'Gastos generales', 'Aportaciones al infonavit', '0'"
                Case 569
                    strValores = "1.2, 2, '601.28', 'Gastos generales', 'Aportaciones al SAR', '0'"
                Case 570
                    strValores = "1.2, 2, '601.29', 'Gastos generales', 'Impuesto estatal sobre nóminas', '0'"
                Case 571
                    strValores = "1.2, 2, '601.30', 'Gastos generales', 'Otras aportaciones', '0'"
                Case 572
                    strValores = "1.2, 2, '601.31', 'Gastos generales', 'Asimilados a salarios', '0'"
                Case 573
                    strValores = "1.2, 2, '601.32', 'Gastos generales', 'Servicios administrativos', '0'"
                Case 574
                    strValores = "1.2, 2, '601.33', 'Gastos generales', 'Servicios administrativos partes relacionadas', '0'"
                Case 575
                    strValores = "1.2, 2, '601.34', 'Gastos generales', 'Honorarios a personas físicas residentes nacionales', '0'"
                Case 576
                    strValores = "1.2, 2, '601.35', 'Gastos generales', 'Honorarios a personas físicas residentes nacionales partes relacionadas', '0'"
                Case 577
                    strValores = "1.2, 2, '601.36', 'Gastos generales', 'Honorarios a personas físicas residentes del extranjero', '0'"
                Case 578
                    strValores = "1.2, 2, '601.37', 'Gastos generales', 'Honorarios a personas físicas residentes del extranjero partes relacionadas', '0'"
                Case 579
                    strValores = "1.2, 2, '601.38', 'Gastos generales', 'Honorarios a personas morales residentes nacionales', '0'"
                Case 580
                    strValores = "1.2, 2, '601.39', 'Gastos generales', 'Honorarios a personas morales residentes nacionales partes relacionadas', '0'"
                Case 581
                    strValores = "1.2, 2, '601.40', 'Gastos generales', 'Honorarios a personas morales residentes del extranjero', '0'"
                Case 582
                    strValores = "1.2, 2, '601.41', 'Gastos generales', 'Honorarios a personas morales residentes del extranjero partes relacionadas', '0'"
                Case 583
                    strValores = "1.2, 2, '601.42', 'Gastos generales', 'Honorarios aduanales personas físicas', '0'"
                Case 584
                    strValores = "1.2, 2, '601.43', 'Gastos generales', 'Honorarios aduanales personas morales', '0'"
                Case 585
                    strValores = "1.2, 2, '601.44', 'Gastos generales', 'Honorarios al consejo de administración', '0'"
                Case 586
                    strValores = "1.2, 2, '601.45', 'Gastos generales', 'Arrendamiento a personas físicas residentes nacionales', '0'"
                Case 587
                    strValores = "1.2, 2, '601.46', 'Gastos generales', 'Arrendamiento a personas morales residentes nacionales', '0'"
                Case 588
                    strValores = "1.2, 2, '601.47', 'Gastos generales', 'Arrendamiento a residentes del extranjero', '0'"
                ' From here the '65.x' codes are scattered: '65.2' goes to '601.48', '65.5' to
                ' '601.49' and '65.4' to '601.50'. '65.1' only appears at '601.84' in Case 625.
                Case 589
                    strValores = "1.2, 2, '601.48', 'Gastos generales', 'Combustibles y lubricantes', '65.2'"
                Case 590
                    strValores = "1.2, 2, '601.49', 'Gastos generales', 'Viáticos y gastos de viaje', '65.5'"
                ' The name 'Teléfono, internet' adds one more ", ", so Split returns seven pieces
                ' for this row. arrValor(2) is still "'601.50'", and the row is looked up by that
                ' code alone.
                Case 591
                    strValores = "1.2, 2, '601.50', 'Gastos generales', 'Teléfono, internet', '65.4'"
                Case 592
                    strValores = "1.2, 2, '601.51', 'Gastos generales', 'Agua', '65.8'"
                Case 593
                    strValores = "1.2, 2, '601.52', 'Gastos generales', 'Energía eléctrica', '65.9'"
                ' '65.10' is quoted text. In the join it matches only an account stored exactly as
                ' '65.10', never one stored as '65.1', which Case 625 maps to '601.84'.
                Case 594
                    strValores = "1.2, 2, '601.53', 'Gastos generales', 'Vigilancia y seguridad', '65.10'"
                Case 595
                    strValores = "1.2, 2, '601.54', 'Gastos generales', 'Limpieza', '0'"
                Case 596
                    strValores = "1.2, 2, '601.55', 'Gastos generales', 'Papelería y artículos de oficina', '65.11'"
                Case 597
                    strValores = "1.2, 2, '601.56', 'Gastos generales', 'Mantenimiento y conservación', '65.13'"
                Case 598
                    strValores = "1.2, 2, '601.57', 'Gastos generales', 'Seguros y fianzas', '65.14'"
                Case 599
                    strValores = "1.2, 2, '601.58', 'Gastos generales', 'Otros impuestos y derechos', '65.16'"
                Case 600
                    strValores = "1.2, 2, '601.59', 'Gastos generales', 'Recargos fiscales', '65.17'"
                Case 601
                    strValores = "1.2, 2, '601.60', 'Gastos generales', 'Cuotas y suscripciones', '65.18'"
                Case 602
                    strValores = "1.2, 2, '601.61', 'Gastos generales', 'Propaganda y publicidad', '65.19'"
                Case 603
                    strValores = "1.2, 2, '601.62', 'Gastos generales', 'Capacitación al personal', '0'"
                Case 604
                    strValores = "1.2, 2, '601.63', 'Gastos generales', 'Donativos y ayudas', '65.21'"
                Case 605
                    strValores = "1.2, 2, '601.64', 'Gastos generales', 'Asistencia técnica', '65.22'"
                Case 606
                    strValores = "1.2, 2, '601.65', 'Gastos generales', 'Regalías sujetas a otros porcentajes', '0'"
                ' The royalty rows map '65.27', '65.28', '65.29', '65.30' and '65.26' to '601.66',
                ' '601.67', '601.69', '601.70' and '601.71'. '601.65' and '601.68' carry '0'.
                Case 607
                    strValores = "1.2, 2, '601.66', 'Gastos generales', 'Regalías sujetas al 5%', '65.27'"
                Case 608
                    strValores = "1.2, 2, '601.67', 'Gastos generales', 'Regalías sujetas al 10%', '65.28'"
                Case 609
                    strValores = "1.2, 2, '601.68', 'Gastos generales', 'Regalías sujetas al 15%', '0'"
                Case 610
                    strValores = "1.2, 2, '601.69', 'Gastos generales', 'Regalías sujetas al 25%', '65.29'"
                Case 611
                    strValores = "1.2, 2, '601.70', 'Gastos generales', 'Regalías sujetas al 30%', '65.30'"
                Case 612
                    strValores = "1.2, 2, '601.71', 'Gastos generales', 'Regalías sin retención', '65.26'"
                Case 613
                    strValores = "1.2, 2, '601.72', 'Gastos generales', 'Fletes y acarreos', '65.23'"
                Case 614
                    strValores = "1.2, 2, '601.73', 'Gastos generales', 'Gastos de importación', '65.24'"
                Case 615
                    strValores = "1.2, 2, '601.74', 'Gastos generales', 'Comisiones sobre ventas', '65.31'"
                Case 616
                    strValores = "1.2, 2, '601.75', 'Gastos generales', 'Comisiones por tarjetas de crédito', '65.35'"
                Case 617
                    strValores = "1.2, 2, '601.76', 'Gastos generales', 'Patentes y marcas', '65.32'"
                Case 618
                    strValores = "1.2, 2, '601.77', 'Gastos generales', 'Uniformes', '0'"
                Case 619
                    strValores = "1.2, 2, '601.78', 'Gastos generales', 'Prediales', '0'"
                Case 620
                    strValores = "1.2, 2, '601.79', 'Gastos generales', 'Gastos generales de urbanización', '0'"
                Case 621
                    strValores = "1.2, 2, '601.80', 'Gastos generales', 'Gastos generales de construcción', '0'"
                Case 622
                    strValores = "1.2, 2, '601.81', 'Gastos generales', 'Fletes del extranjero', '0'"
                Case 623
                    strValores = "1.2, 2, '601.82', 'Gastos generales', 'Recolección de bienes del sector agropecuario y/o ganadero', '0'"
                ' '65.15' maps to '601.83' and '65.1' to '601.84', so the plain old subcode lands
                ' on the last row of the group.
                Case 624
                    strValores = "1.2, 2, '601.83', 'Gastos generales', 'Gastos no deducibles (sin requisitos fiscales)', '65.15'"
                Case 625
                    strValores = "1.2, 2, '601.84', 'Gastos generales', 'Otros gastos generales', '65.1'"
                ' '66' maps to '602'. The only old subcode mapped inside the group is '66.1',
                ' placed on '602.84' in Case 710. '602.01' to '602.83' carry '0'.
                Case 626
                    strValores = "1.2, 1, '602', 'Gastos de venta', 'Gastos de venta', '66'"
                Case 627
                    strValores = "1.2, 2, '602.01', 'Gastos de venta', 'Sueldos y salarios', '0'"
                Case 628
                    strValores = "1.2, 2, '602.02', 'Gastos de venta', 'Compensaciones', '0'"
                Case 629
                    strValores = "1.2, 2, '602.03', 'Gastos de venta', 'Tiempos extras', '0'"
                Case 630
                    strValores = "1.2, 2, '602.04', 'Gastos de venta', 'Premios de asistencia', '0'"
                Case 631
                    strValores = "1.2, 2, '602.05', 'Gastos de venta', 'Premios de puntualidad', '0'"
                Case 632
                    strValores = "1.2, 2, '602.06', 'Gastos de venta', 'Vacaciones', '0'"
                Case 633
                    strValores = "1.2, 2, '602.07', 'Gastos de venta', 'Prima vacacional', '0'"
                Case 634
                    strValores = "1.2, 2, '602.08', 'Gastos de venta', 'Prima dominical', '0'"
                Case 635
                    strValores = "1.2, 2, '602.09', 'Gastos de venta', 'Días festivos', '0'"
                Case 636
                    strValores = "1.2, 2, '602.10', 'Gastos de venta', 'Gratificaciones', '0'"
                Case 637
                    strValores = "1.2, 2, '602.11', 'Gastos de venta', 'Primas de antigüedad', '0'"
                Case 638
                    strValores = "1.2, 2, '602.12', 'Gastos de venta', 'Aguinaldo', '0'"
                Case 639
                    strValores = "1.2, 2, '602.13', 'Gastos de venta', 'Indemnizaciones', '0'"
                Case 640
                    strValores = "1.2, 2, '602.14', 'Gastos de venta', 'Destajo', '0'"
                Case 641
                    strValores = "1.2, 2, '602.15', 'Gastos de venta', 'Despensa', '0'"
                Case 642
                    strValores = "1.2, 2, '602.16', 'Gastos de venta', 'Transporte', '0'"
                Case 643
                    strValores = "1.2, 2, '602.17', 'Gastos de venta', 'Servicio médico', '0'"
                Case 644
                    strValores = "1.2, 2, '602.18', 'Gastos de venta', 'Ayuda en gastos funerarios', '0'"
                Case 645
                    strValores = "1.2, 2, '602.19', 'Gastos de venta', 'Fondo de ahorro', '0'"
                Case 646
                    strValores = "1.2, 2, '602.20', 'Gastos de venta', 'Cuotas sindicales', '0'"
                Case 647
                    strValores = "1.2, 2, '602.21', 'Gastos de venta', 'PTU', '0'"
                Case 648
                    strValores = "1.2, 2, '602.22', 'Gastos de venta', 'Estímulo al personal', '0'"
                Case 649
                    strValores = "1.2, 2, '602.23', 'Gastos de venta', 'Previsión social', '0'"
                Case 650
                    strValores = "1.2, 2, '602.24', 'Gastos de venta', 'Aportaciones para el plan de jubilación', '0'"
                Case 651
                    strValores = "1.2, 2, '602.25', 'Gastos de venta', 'Otras prestaciones al personal', '0'"
                Case 652
                    strValores = "1.2, 2, '602.26', 'Gastos de venta', 'Cuotas al IMSS', '0'"
                Case 653
                    strValores = "1.2, 2, '602.27', 'Gastos de venta', 'Aportaciones al infonavit', '0'"
                Case 654
                    strValores = "1.2, 2, '602.28', 'Gastos de venta', 'Aportaciones al SAR', '0'"
                Case 655
                    strValores = "1.2, 2, '602.29', 'Gastos de venta', 'Impuesto estatal sobre nóminas', '0'"
                Case 656
                    strValores = "1.2, 2, '602.30', 'Gastos de venta', 'Otras aportaciones', '0'"
                Case 657
                    strValores = "1.2, 2, '602.31', 'Gastos de venta', 'Asimilados a salarios', '0'"
                Case 658
                    strValores = "1.2, 2, '602.32', 'Gastos de venta', 'Servicios administrativos', '0'"
                Case 659
                    strValores = "1.2, 2, '602.33', 'Gastos de venta', 'Servicios administrativos partes relacionadas', '0'"
                Case 660
                    strValores = "1.2, 2, '602.34', 'Gastos de venta', 'Honorarios a personas físicas residentes nacionales', '0'"
                Case 661
                    strValores = "1.2, 2, '602.35', 'Gastos de venta', 'Honorarios a personas físicas residentes nacionales partes relacionadas', '0'"
                Case 662
                    strValores = "1.2, 2, '602.36', 'Gastos de venta', 'Honorarios a personas físicas residentes del extranjero', '0'"
                Case 663
                    strValores = "1.2, 2, '602.37', 'Gastos de venta', 'Honorarios a personas físicas residentes del extranjero partes relacionadas', '0'"
                Case 664
                    strValores = "1.2, 2, '602.38', 'Gastos de venta', 'Honorarios a personas morales residentes nacionales', '0'"
                Case 665
                    strValores = "1.2, 2, '602.39', 'Gastos de venta', 'Honorarios a personas morales residentes nacionales partes relacionadas', '0'"
                Case 666
                    strValores = "1.2, 2, '602.40', 'Gastos de venta', 'Honorarios a personas morales residentes del extranjero', '0'"
                Case 667
                    strValores = "1.2, 2, '602.41', 'Gastos de venta', 'Honorarios a personas morales residentes del extranjero partes relacionadas', '0'"
                Case 668
                    strValores = "1.2, 2, '602.42', 'Gastos de venta', 'Honorarios aduanales personas físicas', '0'"
                Case 669
                    strValores = "1.2, 2, '602.43', 'Gastos de venta', 'Honorarios aduanales personas morales', '0'"
                Case 670
                    strValores = "1.2, 2, '602.44', 'Gastos de venta', 'Honorarios al consejo de administración', '0'"
                Case 671
                    strValores = "1.2, 2, '602.45', 'Gastos de venta', 'Arrendamiento a personas físicas residentes nacionales', '0'"
                Case 672
                    strValores = "1.2, 2, '602.46', 'Gastos de venta', 'Arrendamiento a personas morales residentes nacionales', '0'"
                Case 673
                    strValores = "1.2, 2, '602.47', 'Gastos de venta', 'Arrendamiento a residentes del extranjero', '0'"
                Case 674
                    strValores = "1.2, 2, '602.48', 'Gastos de venta', 'Combustibles y lubricantes', '0'"
                Case 675
                    strValores = "1.2, 2, '602.49', 'Gastos de venta', 'Viáticos y gastos de viaje', '0'"
                Case 676
                    strValores = "1.2, 2, '602.50', 'Gastos de venta', 'Teléfono, internet', '0'"
                Case 677
                    strValores = "1.2, 2, '602.51', 'Gastos de venta', 'Agua', '0'"
                Case 678
                    strValores = "1.2, 2, '602.52', 'Gastos de venta', 'Energía eléctrica', '0'"
                Case 679
                    strValores = "1.2, 2, '602.53', 'Gastos de venta', 'Vigilancia y seguridad', '0'"
                Case 680
                    strValores = "1.2, 2, '602.54', 'Gastos de venta', 'Limpieza', '0'"
                Case 681
                    strValores = "1.2, 2, '602.55', 'Gastos de venta', 'Papelería y artículos de oficina', '0'"
                Case 682
                    strValores = "1.2, 2, '602.56', 'Gastos de venta', 'Mantenimiento y conservación', '0'"
                Case 683
                    strValores = "1.2, 2, '602.57', 'Gastos de venta', 'Seguros y fianzas', '0'"
                Case 684
                    strValores = "1.2, 2, '602.58', 'Gastos de venta', 'Otros impuestos y derechos', '0'"
                Case 685
                    strValores = "1.2, 2, '602.59', 'Gastos de venta', 'Recargos fiscales', '0'"
                Case 686
                    strValores = "1.2, 2, '602.60', 'Gastos de venta', 'Cuotas y suscripciones', '0'"
                Case 687
                    strValores = "1.2, 2, '602.61', 'Gastos de venta', 'Propaganda y publicidad', '0'"
                Case 688
                    strValores = "1.2, 2, '602.62', 'Gastos de venta', 'Capacitación al personal', '0'"
                Case 689
                    strValores = "1.2, 2, '602.63', 'Gastos de venta', 'Donativos y ayudas', '0'"
                Case 690
                    strValores = "1.2, 2, '602.64', 'Gastos de venta', 'Asistencia técnica', '0'"
                Case 691
                    strValores = "1.2, 2, '602.65', 'Gastos de venta', 'Regalías sujetas a otros porcentajes', '0'"
                Case 692
                    strValores = "1.2, 2, '602.66', 'Gastos de venta', 'Regalías sujetas al 5%', '0'"
                Case 693
                    strValores = "1.2, 2, '602.67', 'Gastos de venta', 'Regalías sujetas al 10%', '0'"
                Case 694
                    strValores = "1.2, 2, '602.68', 'Gastos de venta', 'Regalías sujetas al 15%', '0'"
                Case 695
                    strValores = "1.2, 2, '602.69', 'Gastos de venta', 'Regalías sujetas al 25%', '0'"
                Case 696
                    strValores = "1.2, 2, '602.70', 'Gastos de venta', 'Regalías sujetas al 30%', '0'"
                Case 697
                    strValores = "1.2, 2, '602.71', 'Gastos de venta', 'Regalías sin retención', '0'"
                Case 698
                    strValores = "1.2, 2, '602.72', 'Gastos de venta', 'Fletes y acarreos', '0'"
                Case 699
                    strValores = "1.2, 2, '602.73', 'Gastos de venta', 'Gastos de importación', '0'"
                Case 700
                    strValores = "1.2, 2, '602.74', 'Gastos de venta', 'Comisiones sobre ventas', '0'"
                Case 701
                    strValores = "1.2, 2, '602.75', 'Gastos de venta', 'Comisiones por tarjetas de crédito', '0'"
                Case 702
                    strValores = "1.2, 2, '602.76', 'Gastos de venta', 'Patentes y marcas', '0'"
                Case 703
                    strValores = "1.2, 2, '602.77', 'Gastos de venta', 'Uniformes', '0'"
                Case 704
                    strValores = "1.2, 2, '602.78', 'Gastos de venta', 'Prediales', '0'"
                Case 705
                    strValores = "1.2, 2, '602.79', 'Gastos de venta', 'Gastos de venta de urbanización', '0'"
                Case 706
                    strValores = "1.2, 2, '602.80', 'Gastos de venta', 'Gastos de venta de construcción', '0'"
                Case 707
                    strValores = "1.2, 2, '602.81', 'Gastos de venta', 'Fletes del extranjero', '0'"
                Case 708
                    strValores = "1.2, 2, '602.82', 'Gastos de venta', 'Recolección de bienes del sector agropecuario y/o ganadero', '0'"
                Case 709
                    strValores = "1.2, 2, '602.83', 'Gastos de venta', 'Gastos no deducibles (sin requisitos fiscales)', '0'"
                Case 710
                    strValores = "1.2, 2, '602.84', 'Gastos de venta', 'Otros gastos de venta', '66.1'"
                ' '67' maps to '603' and '67.1' to '603.82' in Case 793. This group has 82
                ' subcodes against 84 in '601' and '602', because it has no 'Comisiones sobre
                ' ventas' or 'Comisiones por tarjetas de crédito' rows, so equal names sit on
                ' different suffixes.
                Case 711
                    strValores = "1.2, 1, '603', 'Gastos de administración', 'Gastos de administración', '67'"
                Case 712
                    strValores = "1.2, 2, '603.01', 'Gastos de administración', 'Sueldos y salarios', '0'"
                Case 713
                    strValores = "1.2, 2, '603.02', 'Gastos de administración', 'Compensaciones', '0'"
                Case 714
                    strValores = "1.2, 2, '603.03', 'Gastos de administración', 'Tiempos extras', '0'"
                Case 715
                    strValores = "1.2, 2, '603.04', 'Gastos de administración', 'Premios de asistencia', '0'"
                Case 716
                    strValores = "1.2, 2, '603.05', 'Gastos de administración', 'Premios de puntualidad', '0'"
                Case 717
                    strValores = "1.2, 2, '603.06', 'Gastos de administración', 'Vacaciones', '0'"
                Case 718
                    strValores = "1.2, 2, '603.07', 'Gastos de administración', 'Prima vacacional', '0'"
                Case 719
                    strValores = "1.2, 2, '603.08', 'Gastos de administración', 'Prima dominical', '0'"
                Case 720
                    strValores = "1.2, 2, '603.09', 'Gastos de administración', 'Días festivos', '0'"
                Case 721
                    strValores = "1.2, 2, '603.10', 'Gastos de administración', 'Gratificaciones', '0'"
                Case 722
                    strValores = "1.2, 2, '603.11', 'Gastos de administración', 'Primas de antigüedad', '0'"
                Case 723
                    strValores = "1.2, 2, '603.12', 'Gastos de administración', 'Aguinaldo', '0'"
                Case 724
                    strValores = "1.2, 2, '603.13', 'Gastos de administración', 'Indemnizaciones', '0'"
                Case 725
                    strValores = "1.2, 2, '603.14', 'Gastos de administración', 'Destajo', '0'"
                Case 726
                    strValores = "1.2, 2, '603.15', 'Gastos de administración', 'Despensa', '0'"
                Case 727
                    strValores = "1.2, 2, '603.16', 'Gastos de administración', 'Transporte', '0'"
                Case 728
                    strValores = "1.2, 2, '603.17', 'Gastos de administración', 'Servicio médico', '0'"
                Case 729
                    strValores = "1.2, 2, '603.18', 'Gastos de administración', 'Ayuda en gastos funerarios', '0'"
                Case 730
                    strValores = "1.2, 2, '603.19', 'Gastos de administración', 'Fondo de ahorro', '0'"
                Case 731
                    strValores = "1.2, 2, '603.20', 'Gastos de administración', 'Cuotas sindicales', '0'"
                Case 732
                    strValores = "1.2, 2, '603.21', 'Gastos de administración', 'PTU', '0'"
                Case 733
                    strValores = "1.2, 2, '603.22', 'Gastos de administración', 'Estímulo al personal', '0'"
                Case 734
                    strValores = "1.2, 2, '603.23', 'Gastos de administración', 'Previsión social', '0'"
                Case 735
                    strValores = "1.2, 2, '603.24', 'Gastos de administración', 'Aportaciones para el plan de jubilación', '0'"
                Case 736
                    strValores = "1.2, 2, '603.25', 'Gastos de administración', 'Otras prestaciones al personal', '0'"
                Case 737
                    strValores = "1.2, 2, '603.26', 'Gastos de administración', 'Cuotas al IMSS', '0'"
                Case 738
                    strValores = "1.2, 2, '603.27', 'Gastos de administración', 'Aportaciones al infonavit', '0'"
                Case 739
                    strValores = "1.2, 2, '603.28', 'Gastos de administración', 'Aportaciones al SAR', '0'"
                Case 740
                    strValores = "1.2, 2, '603.29', 'Gastos de administración', 'Impuesto estatal sobre nóminas', '0'"
                Case 741
                    strValores = "1.2, 2, '603.30', 'Gastos de administración', 'Otras aportaciones', '0'"
                Case 742
                    strValores = "1.2, 2, '603.31', 'Gastos de administración', 'Asimilados a salarios', '0'"
                Case 743
                    strValores = "1.2, 2, '603.32', 'Gastos de administración', 'Servicios administrativos', '0'"
                Case 744
                    strValores = "1.2, 2, '603.33', 'Gastos de administración', 'Servicios administrativos partes relacionadas', '0'"
                Case 745
                    strValores = "1.2, 2, '603.34', 'Gastos de administración', 'Honorarios a personas físicas residentes nacionales', '0'"
                Case 746
                    strValores = "1.2, 2, '603.35', 'Gastos de administración', 'Honorarios a personas físicas residentes nacionales partes relacionadas', '0'"
                Case 747
                    strValores = "1.2, 2, '603.36', 'Gastos de administración', 'Honorarios a personas físicas residentes del extranjero', '0'"
                Case 748
                    strValores = "1.2, 2, '603.37', 'Gastos de administración', 'Honorarios a personas físicas residentes del extranjero partes relacionadas', '0'"
                Case 749
                    strValores = "1.2, 2, '603.38', 'Gastos de administración', 'Honorarios a personas morales residentes nacionales', '0'"
                Case 750
                    strValores = "1.2, 2, '603.39', 'Gastos de administración', 'Honorarios a personas morales residentes nacionales partes relacionadas', '0'"
                Case 751
                    strValores = "1.2, 2, '603.40', 'Gastos de administración', 'Honorarios a personas morales residentes del extranjero', '0'"
                Case 752
                    strValores = "1.2, 2, '603.41', 'Gastos de administración', 'Honorarios a personas morales residentes del extranjero partes relacionadas', '0'"
                Case 753
                    strValores = "1.2, 2, '603.42', 'Gastos de administración', 'Honorarios aduanales personas físicas', '0'"
                Case 754
                    strValores = "1.2, 2, '603.43', 'Gastos de administración', 'Honorarios aduanales personas morales', '0'"
                Case 755
                    strValores = "1.2, 2, '603.44', 'Gastos de administración', 'Honorarios al consejo de administración', '0'"
                Case 756
                    strValores = "1.2, 2, '603.45', 'Gastos de administración', 'Arrendamiento a personas físicas residentes nacionales', '0'"
                Case 757
                    strValores = "1.2, 2, '603.46', 'Gastos de administración', 'Arrendamiento a personas morales residentes nacionales', '0'"
                Case 758
                    strValores = "1.2, 2, '603.47', 'Gastos de administración', 'Arrendamiento a residentes del extranjero', '0'"
                Case 759
                    strValores = "1.2, 2, '603.48', 'Gastos de administración', 'Combustibles y lubricantes', '0'"
                Case 760
                    strValores = "1.2, 2, '603.49', 'Gastos de administración', 'Viáticos y gastos de viaje', '0'"
                Case 761
                    strValores = "1.2, 2, '603.50', 'Gastos de administración', 'Teléfono, internet', '0'"
                Case 762
                    strValores = "1.2, 2, '603.51', 'Gastos de administración', 'Agua', '0'"
                Case 763
                    strValores = "1.2, 2, '603.52', 'Gastos de administración', 'Energía eléctrica', '0'"
                Case 764
                    strValores = "1.2, 2, '603.53', 'Gastos de administración', 'Vigilancia y seguridad', '0'"
                Case 765
                    strValores = "1.2, 2, '603.54', 'Gastos de administración', 'Limpieza', '0'"
                Case 766
                    strValores = "1.2, 2, '603.55', 'Gastos de administración', 'Papelería y artículos de oficina', '0'"
                Case 767
                    strValores = "1.2, 2, '603.56', 'Gastos de administración', 'Mantenimiento y conservación', '0'"
                Case 768
                    strValores = "1.2, 2, '603.57', 'Gastos de administración', 'Seguros y fianzas', '0'"
                Case 769
                    strValores = "1.2, 2, '603.58', 'Gastos de administración', 'Otros impuestos y derechos', '0'"
                Case 770
                    strValores = "1.2, 2, '603.59', 'Gastos de administración', 'Recargos fiscales', '0'"
                Case 771
                    strValores = "1.2, 2, '603.60', 'Gastos de administración', 'Cuotas y suscripciones', '0'"
                Case 772
                    strValores = "1.2, 2, '603.61', 'Gastos de administración', 'Propaganda y publicidad', '0'"
                Case 773
                    strValores = "1.2, 2, '603.62', 'Gastos de administración', 'Capacitación al personal', '0'"
                Case 774
                    strValores = "1.2, 2, '603.63', 'Gastos de administración', 'Donativos y ayudas', '0'"
                Case 775
                    strValores = "1.2, 2, '603.64', 'Gastos de administración', 'Asistencia técnica', '0'"
                Case 776
                    strValores = "1.2, 2, '603.65', 'Gastos de administración', 'Regalías sujetas a otros porcentajes', '0'"
                Case 777
                    strValores = "1.2, 2, '603.66', 'Gastos de administración', 'Regalías sujetas al 5%', '0'"
                Case 778
                    strValores = "1.2, 2, '603.67', 'Gastos de administración', 'Regalías sujetas al 10%', '0'"
                Case 779
                    strValores = "1.2, 2, '603.68', 'Gastos de administración', 'Regalías sujetas al 15%', '0'"
                Case 780
                    strValores = "1.2, 2, '603.69', 'Gastos de administración', 'Regalías sujetas al 25%', '0'"
                Case 781
                    strValores = "1.2, 2, '603.70', 'Gastos de administración', 'Regalías sujetas al 30%', '0'"
                Case 782
                    strValores = "1.2, 2, '603.71', 'Gastos de administración', 'Regalías sin retención', '0'"
                Case 783
                    strValores = "1.2, 2, '603.72', 'Gastos de administración', 'Fletes y acarreos', '0'"
                Case 784
                    strValores = "1.2, 2, '603.73', 'Gastos de administración', 'Gastos de importación', '0'"
                Case 785
                    strValores = "1.2, 2, '603.74', 'Gastos de administración', 'Patentes y marcas', '0'"
                Case 786
                    strValores = "1.2, 2, '603.75', 'Gastos de administración', 'Uniformes', '0'"
                Case 787
                    strValores = "1.2, 2, '603.76', 'Gastos de administración', 'Prediales', '0'"
                Case 788
                    strValores = "1.2, 2, '603.77', 'Gastos de administración', 'Gastos de administración de urbanización', '0'"
                Case 789
                    strValores = "1.2, 2, '603.78', 'Gastos de administración', 'Gastos de administración de construcción', '0'"
                Case 790
                    strValores = "1.2, 2, '603.79', 'Gastos de administración', 'Fletes del extranjero', '0'"
                Case 791
                    strValores = "1.2, 2, '603.80', 'Gastos de administración', 'Recolección de bienes del sector agropecuario y/o ganadero', '0'"
                Case 792
                    strValores = "1.2, 2, '603.81', 'Gastos de administración', 'Gastos no deducibles (sin requisitos fiscales)', '0'"
                Case 793
                    strValores = "1.2, 2, '603.82', 'Gastos de administración', 'Otros gastos de administración', '67.1'"
                ' '604' and its 82 subcodes, Cases 794 to 876, carry '0'. These 83 rows can be
                ' inserted, but the remapping step moves no account onto any of them.
                Case 794
                    strValores = "1.2, 1, '604', 'Gastos de fabricación', 'Gastos de fabricación', '0'"
                Case 795
                    strValores = "1.2, 2, '604.01', 'Gastos de fabricación', 'Sueldos y salarios', '0'"
                Case 796
                    strValores = "1.2, 2, '604.02', 'Gastos de fabricación', 'Compensaciones', '0'"
                Case 797
                    strValores = "1.2, 2, '604.03', 'Gastos de fabricación', 'Tiempos extras', '0'"
                Case 798
                    strValores = "1.2, 2, '604.04', 'Gastos de fabricación', 'Premios de asistencia', '0'"
                Case 799
                    strValores = "1.2, 2, '604.05', 'Gastos de fabricación', 'Premios de puntualidad', '0'"
                Case 800
                    strValores = "1.2, 2, '604.06', 'Gastos de fabricación', 'Vacaciones', '0'"
                Case 801
                    strValores = "1.2, 2, '604.07', 'Gastos de fabricación', 'Prima vacacional', '0'"
                Case 802
                    strValores = "1.2, 2, '604.08', 'Gastos de fabricación', 'Prima dominical', '0'"
                Case 803
                    strValores = "1.2, 2, '604.09', 'Gastos de fabricación', 'Días festivos', '0'"
                Case 804
                    strValores = "1.2, 2, '604.10', 'Gastos de fabricación', 'Gratificaciones', '0'"
                Case 805
                    strValores = "1.2, 2, '604.11', 'Gastos de fabricación', 'Primas de antigüedad', '0'"
                Case 806
                    strValores = "1.2, 2, '604.12', 'Gastos de fabricación', 'Aguinaldo', '0'"
                Case 807
                    strValores = "1.2, 2, '604.13', 'Gastos de fabricación', 'Indemnizaciones', '0'"
                Case 808
                    strValores = "1.2, 2, '604.14', 'Gastos de fabricación', 'Destajo', '0'"
                Case 809
                    strValores = "1.2, 2, '604.15', 'Gastos de fabricación', 'Despensa', '0'"
                Case 810
                    strValores = "1.2, 2, '604.16', 'Gastos de fabricación', 'Transporte', '0'"
                Case 811
                    strValores = "1.2, 2, '604.17', 'Gastos de fabricación', 'Servicio médico', '0'"
                Case 812
                    strValores = "1.2, 2, '604.18', 'Gastos de fabricación', 'Ayuda en gastos funerarios', '0'"
                Case 813
                    strValores = "1.2, 2, '604.19', 'Gastos de fabricación', 'Fondo de ahorro', '0'"
                Case 814
                    strValores = "1.2, 2, '604.20', 'Gastos de fabricación', 'Cuotas sindicales', '0'"
                Case 815
                    strValores = "1.2, 2, '604.21', 'Gastos de fabricación', 'PTU', '0'"
                Case 816
                    strValores = "1.2, 2, '604.22', 'Gastos de fabricación', 'Estímulo al personal', '0'"
                Case 817
                    strValores = "1.2, 2, '604.23', 'Gastos de fabricación', 'Previsión social', '0'"
                Case 818
                    strValores = "1.2, 2, '604.24', 'Gastos de fabricación', 'Aportaciones para el plan de jubilación', '0'"
                Case 819
                    strValores = "1.2, 2, '604.25', 'Gastos de fabricación', 'Otras prestaciones al personal', '0'"
                Case 820
                    strValores = "1.2, 2, '604.26', 'Gastos de fabricación', 'Cuotas al IMSS', '0'"
                Case 821
                    strValores = "1.2, 2, '604.27', 'Gastos de fabricación', 'Aportaciones al infonavit', '0'"
                Case 822
                    strValores = "1.2, 2, '604.28', 'Gastos de fabricación', 'Aportaciones al SAR', '0'"
                Case 823
                    strValores = "1.2, 2, '604.29', 'Gastos de fabricación', 'Impuesto estatal sobre nóminas', '0'"
                Case 824
                    strValores = "1.2, 2, '604.30', 'Gastos de fabricación', 'Otras aportaciones', '0'"
                Case 825
                    strValores = "1.2, 2, '604.31', 'Gastos de fabricación', 'Asimilados a salarios', '0'"
                Case 826
                    strValores = "1.2, 2, '604.32', 'Gastos de fabricación', 'Servicios administrativos', '0'"
                Case 827
                    strValores = "1.2, 2, '604.33', 'Gastos de fabricación', 'Servicios administrativos partes relacionadas', '0'"
                Case 828
                    strValores = "1.2, 2, '604.34', 'Gastos de fabricación', 'Honorarios a personas físicas residentes nacionales', '0'"
                Case 829
                    strValores = "1.2, 2, '604.35', 'Gastos de fabricación', 'Honorarios a personas físicas residentes nacionales partes relacionadas', '0'"
                Case 830
                    strValores = "1.2, 2, '604.36', 'Gastos de fabricación', 'Honorarios a personas físicas residentes del extranjero', '0'"
                Case 831
                    strValores = "1.2, 2, '604.37', 'Gastos de fabricación', 'Honorarios a personas físicas residentes del extranjero partes relacionadas', '0'"
                Case 832
                    strValores = "1.2, 2, '604.38', 'Gastos de fabricación', 'Honorarios a personas morales residentes nacionales', '0'"
                Case 833
                    strValores = "1.2, 2, '604.39', 'Gastos de fabricación', 'Honorarios a personas morales residentes nacionales partes relacionadas', '0'"
                Case 834
                    strValores = "1.2, 2, '604.40', 'Gastos de fabricación', 'Honorarios a personas morales residentes del extranjero', '0'"
                Case 835
                    strValores = "1.2, 2, '604.41', 'Gastos de fabricación', 'Honorarios a personas morales residentes del extranjero partes relacionadas', '0'"
                Case 836
                    strValores = "1.2, 2, '604.42', 'Gastos de fabricación', 'Honorarios aduanales personas físicas', '0'"
                Case 837
                    strValores = "1.2, 2, '604.43', 'Gastos de fabricación', 'Honorarios aduanales personas morales', '0'"
                Case 838
                    strValores = "1.2, 2, '604.44', 'Gastos de fabricación', 'Honorarios al consejo de administración', '0'"
                Case 839
                    strValores = "1.2, 2, '604.45', 'Gastos de fabricación', 'Arrendamiento a personas físicas residentes nacionales', '0'"
                Case 840
                    strValores = "1.2, 2, '604.46', 'Gastos de fabricación', 'Arrendamiento a personas morales residentes nacionales', '0'"
                Case 841
                    strValores = "1.2, 2, '604.47', 'Gastos de fabricación', 'Arrendamiento a residentes del extranjero', '0'"
                Case 842
                    strValores = "1.2, 2, '604.48', 'Gastos de fabricación', 'Combustibles y lubricantes', '0'"
                Case 843
                    strValores = "1.2, 2, '604.49', 'Gastos de fabricación', 'Viáticos y gastos de viaje', '0'"
                Case 844
                    strValores = "1.2, 2, '604.50', 'Gastos de fabricación', 'Teléfono, internet', '0'"
                Case 845
                    strValores = "1.2, 2, '604.51', 'Gastos de fabricación', 'Agua', '0'"
                Case 846
                    strValores = "1.2, 2, '604.52', 'Gastos de fabricación', 'Energía eléctrica', '0'"
                Case 847
                    strValores = "1.2, 2, '604.53', 'Gastos de fabricación', 'Vigilancia y seguridad', '0'"
                Case 848
                    strValores = "1.2, 2, '604.54', 'Gastos de fabricación', 'Limpieza', '0'"
                Case 849
                    strValores = "1.2, 2, '604.55', 'Gastos de fabricación', 'Papelería y artículos de oficina', '0'"
                Case 850
                    strValores = "1.2, 2, '604.56', 'Gastos de fabricación', 'Mantenimiento y conservación', '0'"
                Case 851
                    strValores = "1.2, 2, '604.57', 'Gastos de fabricación', 'Seguros y fianzas', '0'"
                Case 852
                    strValores = "1.2, 2, '604.58', 'Gastos de fabricación', 'Otros impuestos y derechos', '0'"
                Case 853
                    strValores = "1.2, 2, '604.59', 'Gastos de fabricación', 'Recargos fiscales', '0'"
                Case 854
                    strValores = "1.2, 2, '604.60', 'Gastos de fabricación', 'Cuotas y suscripciones', '0'"
                Case 855
                    strValores = "1.2, 2, '604.61', 'Gastos de fabricación', 'Propaganda y publicidad', '0'"
                Case 856
                    strValores = "1.2, 2, '604.62', 'Gastos de fabricación', 'Capacitación al personal', '0'"
                Case 857
                    strValores = "1.2, 2, '604.63', 'Gastos de fabricación', 'Donativos y ayudas', '0'"
                Case 858
                    strValores = "1.2, 2, '604.64', 'Gastos de fabricación', 'Asistencia técnica', '0'"
                Case 859
                    strValores = "1.2, 2, '604.65', 'Gastos de fabricación', 'Regalías sujetas a otros porcentajes', '0'"
                Case 860
                    strValores = "1.2, 2, '604.66', 'Gastos de fabricación', 'Regalías sujetas al 5%', '0'"
                Case 861
                    strValores = "1.2, 2, '604.67', 'Gastos de fabricación', 'Regalías sujetas al 10%', '0'"
                Case 862
                    strValores = "1.2, 2, '604.68', 'Gastos de fabricación', 'Regalías sujetas al 15%', '0'"
                Case 863
                    strValores = "1.2, 2, '604.69', 'Gastos de fabricación', 'Regalías sujetas al 25%', '0'"
                Case 864
                    strValores = "1.2, 2, '604.70', 'Gastos de fabricación', 'Regalías sujetas al 30%', '0'"
                Case 865
                    strValores = "1.2, 2, '604.71', 'Gastos de fabricación', 'Regalías sin retención', '0'"
                Case 866
                    strValores = "1.2, 2, '604.72', 'Gastos de fabricación', 'Fletes y acarreos', '0'"
                Case 867
                    strValores = "1.2, 2, '604.73', 'Gastos de fabricación', 'Gastos de importación', '0'"
                Case 868
                    strValores = "1.2, 2, '604.74', 'Gastos de fabricación', 'Patentes y marcas', '0'"
                Case 869
                    strValores = "1.2, 2, '604.75', 'Gastos de fabricación', 'Uniformes', '0'"
                Case 870
                    strValores = "1.2, 2, '604.76', 'Gastos de fabricación', 'Prediales', '0'"
                Case 871
                    strValores = "1.2, 2, '604.77', 'Gastos de fabricación', 'Gastos de fabricación de urbanización', '0'"
                Case 872
                    strValores = "1.2, 2, '604.78', 'Gastos de fabricación', 'Gastos de fabricación de construcción', '0'"
                Case 873
                    strValores = "1.2, 2, '604.79', 'Gastos de fabricación', 'Fletes del extranjero', '0'"
                Case 874
                    strValores = "1.2, 2, '604.80', 'Gastos de fabricación', 'Recolección de bienes del sector agropecuario y/o ganadero', '0'"
                Case 875
                    strValores = "1.2, 2, '604.81', 'Gastos de fabricación', 'Gastos no deducibles (sin requisitos fiscales)', '0'"
                Case 876
                    strValores = "1.2, 2, '604.82', 'Gastos de fabricación', 'Otros gastos de fabricación', '0'"
                ' '605' and its 31 subcodes, Cases 877 to 908, carry '0'. Their suffixes do not
                ' line up with the other expense groups: 'Sueldos y Salarios' is '605.02' here,
                ' after 'Mano de obra' at '605.01'.
                Case 877
                    strValores = "1.2, 1, '605', 'Mano de obra directa', 'Mano de obra directa', '0'"
                Case 878
                    strValores = "1.2, 2, '605.01', 'Mano de obra directa', 'Mano de obra', '0'"
                Case 879
                    strValores = "1.2, 2, '605.02', 'Mano de obra directa', 'Sueldos y Salarios', '0'"
                Case 880
                    strValores = "1.2, 2, '605.03', 'Mano de obra directa', 'Compensaciones', '0'"
                Case 881
                    strValores = "1.2, 2, '605.04', 'Mano de obra directa', 'Tiempos extras', '0'"
                Case 882
                    strValores = "1.2, 2, '605.05', 'Mano de obra directa', 'Premios de asistencia', '0'"
                Case 883
                    strValores = "1.2, 2, '605.06', 'Mano de obra directa', 'Premios de puntualidad', '0'"
                Case 884
                    strValores = "1.2, 2, '605.07', 'Mano de obra directa', 'Vacaciones', '0'"
                Case 885
                    strValores = "1.2, 2, '605.08', 'Mano de obra directa', 'Prima vacacional', '0'"
                Case 886
                    strValores = "1.2, 2, '605.09', 'Mano de obra directa', 'Prima dominical', '0'"
                Case 887
                    strValores = "1.2, 2, '605.10', 'Mano de obra directa', 'Días festivos', '0'"
                Case 888
                    strValores = "1.2, 2, '605.11', 'Mano de obra directa', 'Gratificaciones', '0'"
                Case 889
                    strValores = "1.2, 2, '605.12', 'Mano de obra directa', 'Primas de antigüedad', '0'"
                Case 890
                    strValores = "1.2, 2, '605.13', 'Mano de obra directa', 'Aguinaldo', '0'"
                Case 891
                    strValores = "1.2, 2, '605.14', 'Mano de obra directa', 'Indemnizaciones', '0'"
                Case 892
                    strValores = "1.2, 2, '605.15', 'Mano de obra directa', 'Destajo', '0'"
                Case 893
                    strValores = "1.2, 2, '605.16', 'Mano de obra directa', 'Despensa', '0'"
                Case 894
                    strValores = "1.2, 2, '605.17', 'Mano de obra directa', 'Transporte', '0'"
                Case 895
                    strValores = "1.2, 2, '605.18', 'Mano de obra directa', 'Servicio médico', '0'"
                Case 896
                    strValores = "1.2, 2, '605.19', 'Mano de obra directa', 'Ayuda en gastos funerarios', '0'"
                Case 897
                    strValores = "1.2, 2, '605.20', 'Mano de obra directa', 'Fondo de ahorro', '0'"
                Case 898
                    strValores = "1.2, 2, '605.21', 'Mano de obra directa', 'Cuotas sindicales', '0'"
                Case 899
                    strValores = "1.2, 2, '605.22', 'Mano de obra directa', 'PTU', '0'"
                Case 900
                    strValores = "1.2, 2, '605.23', 'Mano de obra directa', 'Estímulo al personal', '0'"
                Case 901
                    strValores = "1.2, 2, '605.24', 'Mano de obra directa', 'Previsión social', '0'"
                Case 902
                    strValores = "1.2, 2, '605.25', 'Mano de obra directa', 'Aportaciones para el plan de jubilación', '0'"
                Case 903
                    strValores = "1.2, 2, '605.26', 'Mano de obra directa', 'Otras prestaciones al personal', '0'"
                Case 904
                    strValores = "1.2, 2, '605.27', 'Mano de obra directa', 'Asimilados a salarios', '0'"
                Case 905
                    strValores = "1.2, 2, '605.28', 'Mano de obra directa', 'Cuotas al IMSS', '0'"
                Case 906
                    strValores = "1.2, 2, '605.29', 'Mano de obra directa', 'Aportaciones al infonavit', '0'"
                Case 907
                    strValores = "1.2, 2, '605.30', 'Mano de obra directa', 'Aportaciones al SAR', '0'"
                Case 908
                    strValores = "1.2, 2, '605.31', 'Mano de obra directa', 'Otros costos de mano de obra directa', '0'"
                ' The '606' pair carries '0'. The old '70' and '70.1' then map to '607' and
                ' '607.01' in the next two rows.
                Case 909
                    strValores = "1.2, 1, '606', 'Facilidades administrativas fiscales', 'Facilidades administrativas fiscales', '0'"
                Case 910
                    strValores = "1.2, 2, '606.01', 'Facilidades administrativas fiscales', 'Facilidades administrativas fiscales', '0'"
                Case 911
                    strValores = "1.2, 1, '607', 'Participación de los trabajadores en las utilidades', 'Participación de los trabajadores en las utilidades', '70'"
                Case 912
                    strValores = "1.2, 2, '607.01', 'Participación de los trabajadores en las utilidades', 'Participación de los trabajadores en las utilidades', '70.1'"
                ' Cases 913 to 921, the groups '608' to '611', carry '0'.
                Case 913
                    strValores = "1.2, 1, '608', 'Participación en resultados de subsidiarias', 'Participación en resultados de subsidiarias', '0'"
                Case 914
                    strValores = "1.2, 2, '608.01', 'Participación en resultados de subsidiarias', 'Participación en resultados de subsidiarias', '0'"
                Case 915
                    strValores = "1.2, 1, '609', 'Participación en resultados de asociadas', 'Participación en resultados de asociadas', '0'"
                Case 916
                    strValores = "1.2, 2, '609.01', 'Participación en resultados de asociadas', 'Participación en resultados de asociadas', '0'"
                Case 917
                    strValores = "1.2, 1, '610', 'Participación de los trabajadores en las utilidades diferida', 'Participación de los trabajadores en las utilidades diferida', '0'"
                Case 918
                    strValores = "1.2, 2, '610.01', 'Participación de los trabajadores en las utilidades diferida', 'Participación de los trabajadores en las utilidades diferida', '0'"
                Case 919
                    strValores = "1.2, 1, '611', 'Impuesto Sobre la renta', 'Impuesto Sobre la renta', '0'"
                Case 920
                    strValores = "1.2, 2, '611.01', 'Impuesto Sobre la renta', 'Impuesto Sobre la renta', '0'"
                Case 921
                    strValores = "1.2, 2, '611.02', 'Impuesto Sobre la renta', 'Impuesto Sobre la renta por remanente distribuible', '0'"
                ' '71' and '71.1' map to '612' and '612.01'. '72' maps to '613' two rows later.
                Case 922
                    strValores = "1.2, 1, '612', 'Gastos no deducibles para CUFIN', 'Gastos no deducibles para CUFIN', '71'"
                Case 923
                    strValores = "1.2, 2, '612.01', 'Gastos no deducibles para CUFIN', 'Gastos no deducibles para CUFIN', '71.1'"
                Case 924
                    strValores = "1.2, 1, '613', 'Depreciación contable', 'Depreciación contable', '72'"
                ' '72.1' to '72.5' map in order to '613.01' to '613.05', and '72.6' maps to
                ' '613.08'. These are the same positions that '25.1' to '25.6' take in '171'.
                Case 925
                    strValores = "1.2, 2, '613.01', 'Depreciación contable', 'Depreciación de edificios', '72.1'"
                Case 926
                    strValores = "1.2, 2, '613.02', 'Depreciación contable', 'Depreciación de maquinaria y equipo', '72.2'"
                Case 927
                    strValores = "1.2, 2, '613.03', 'Depreciación contable', 'Depreciación de automóviles, autobuses, camiones de carga, tractocamiones, montacargas y remolques', '72.3'"
                Case 928
                    strValores = "1.2, 2, '613.04', 'Depreciación contable', 'Depreciación de mobiliario y equipo de oficina', '72.4'"
                Case 929
                    strValores = "1.2, 2, '613.05', 'Depreciación contable', 'Depreciación de equipo de cómputo', '72.5'"
                Case 930
                    strValores = "1.2, 2, '613.06', 'Depreciación contable', 'Depreciación de equipo de comunicación', '0'"
                Case 931
                    strValores = "1.2, 2, '613.07', 'Depreciación contable', 'Depreciación de activos biológicos, vegetales y semovientes', '0'"
                Case 932
                    strValores = "1.2, 2, '613.08', 'Depreciación contable', 'Depreciación de otros activos fijos', '72.6'"
                Case 933
                    strValores = "1.2, 2, '613.09', 'Depreciación contable', 'Depreciación de ferrocarriles', '0'"
                Case 934
                    strValores = "1.2, 2, '613.10', 'Depreciación contable', 'Depreciación de embarcaciones', '0'"
                Case 935
                    strValores = "1.2, 2, '613.11', 'Depreciación contable', 'Depreciación de aviones', '0'"
                Case 936
                    strValores = "1.2, 2, '613.12', 'Depreciación contable', 'Depreciación de troqueles, moldes, matrices y herramental', '0'"
                Case 937
                    strValores = "1.2, 2, '613.13', 'Depreciación contable', 'Depreciación de equipo de comunicaciones telefónicas', '0'"
                Case 938
                    strValores = "1.2, 2, '613.14', 'Depreciación contable', 'Depreciación de equipo de comunicación satelital', '0'"
                Case 939
                    strValores = "1.2, 2, '613.15', 'Depreciación contable', 'Depreciación de equipo de adaptaciones para personas con capacidades diferentes', '0'"
                Case 940
                    strValores = "1.2, 2, '613.16', 'Depreciación contable', 'Depreciación de maquinaria y equipo de generación de energía de fuentes renovables o de sistemas de cogeneración de electricidad eficiente', '0'"
                Case 941
                    strValores = "1.2, 2, '613.17', 'Depreciación contable', 'Depreciación de adaptaciones y mejoras', '0'"
                Case 942
                    strValores = "1.2, 2, '613.18', 'Depreciación contable', 'Depreciación de otra maquinaria y equipo', '0'"
                ' '73' maps to '614', and '73.1' maps to the group's last subcode '614.10' in Case
                ' 953.
                Case 943
                    strValores = "1.2, 1, '614', 'Amortización contable', 'Amortización contable', '73'"
                Case 944
                    strValores = "1.2, 2, '614.01', 'Amortización contable', 'Amortización de gastos diferidos', '0'"
                Case 945
                    strValores = "1.2, 2, '614.02', 'Amortización contable', 'Amortización de gastos pre operativos', '0'"
                Case 946
                    strValores = "1.2, 2, '614.03', 'Amortización contable', 'Amortización de regalías, asistencia técnica y otros gastos diferidos', '0'"
                Case 947
                    strValores = "1.2, 2, '614.04', 'Amortización contable', 'Amortización de activos intangibles', '0'"
                Case 948
                    strValores = "1.2, 2, '614.05', 'Amortización contable', 'Amortización de gastos de organización', '0'"
                Case 949
                    strValores = "1.2, 2, '614.06', 'Amortización contable', 'Amortización de investigación y desarrollo de mercado', '0'"
                Case 950
                    strValores = "1.2, 2, '614.07', 'Amortización contable', 'Amortización de marcas y patentes', '0'"
                Case 951
                    strValores = "1.2, 2, '614.08', 'Amortización contable', 'Amortización de crédito mercantil', '0'"
                Case 952
                    strValores = "1.2, 2, '614.09', 'Amortización contable', 'Amortización de gastos de instalación', '0'"
                Case 953
                    strValores = "1.2, 2, '614.10', 'Amortización contable', 'Amortización de otros activos diferidos', '73.1'"
                ' The header '700' comes at rowNo 954. The old '68' and '69' groups map into it,
                ' while '70' to '73' were placed in '607' to '614' above.
                Case 954
                    strValores = "1.2, 0, '700', 'Resultado integral de financiamiento', 'Resultado integral de financiamiento', '0'"
                Case 955
                    strValores = "1.2, 1, '701', 'Gastos financieros', 'Gastos financieros', '68'"
                Case 956
                    strValores = "1.2, 2, '701.01', 'Gastos financieros', 'Pérdida cambiaria', '0'"
                Case 957
                    strValores = "1.2, 2, '701.02', 'Gastos financieros', 'Pérdida cambiaria nacional parte relacionada', '0'"
                Case 958
                    strValores = "1.2, 2, '701.03', 'Gastos financieros', 'Pérdida cambiaria extranjero parte relacionada', '0'"
                Case 959
                    strValores = "1.2, 2, '701.04', 'Gastos financieros', 'Intereses a cargo bancario nacional', '0'"
                Case 960
                    strValores = "1.2, 2, '701.05', 'Gastos financieros', 'Intereses a cargo bancario extranjero', '0'"
                Case 961
                    strValores = "1.2, 2, '701.06', 'Gastos financieros', 'Intereses a cargo de personas físicas nacional', '0'"
                Case 962
                    strValores = "1.2, 2, '701.07', 'Gastos financieros', 'Intereses a cargo de personas físicas extranjero', '0'"
                Case 963
                    strValores = "1.2, 2, '701.08', 'Gastos financieros', 'Intereses a cargo de personas morales nacional', '0'"
                Case 964
                    strValores = "1.2, 2, '701.09', 'Gastos financieros', 'Intereses a cargo de personas morales extranjero', '0'"
                Case 965
                    strValores = "1.2, 2, '701.10', 'Gastos financieros', 'Comisiones bancarias', '0'"
                ' '68' maps to '701' and '68.1' to '701.11', the last subcode. The '702' group
                ' after it carries '0' throughout.
                Case 966
                    strValores = "1.2, 2, '701.11', 'Gastos financieros', 'Otros gastos financieros', '68.1'"
                Case 967
                    strValores = "1.2, 1, '702', 'Productos financieros', 'Productos financieros', '0'"
                Case 968
                    strValores = "1.2, 2, '702.01', 'Productos financieros', 'Utilidad cambiaria', '0'"
                Case 969
                    strValores = "1.2, 2, '702.02', 'Productos financieros', 'Utilidad cambiaria nacional parte relacionada', '0'"
                Case 970
                    strValores = "1.2, 2, '702.03', 'Productos financieros', 'Utilidad cambiaria extranjero parte relacionada', '0'"
                Case 971
                    strValores = "1.2, 2, '702.04', 'Productos financieros', 'Intereses a favor bancarios nacional', '0'"
                Case 972
                    strValores = "1.2, 2, '702.05', 'Productos financieros', 'Intereses a favor bancarios extranjero', '0'"
                Case 973
                    strValores = "1.2, 2, '702.06', 'Productos financieros', 'Intereses a favor de personas físicas nacional', '0'"
                Case 974
                    strValores = "1.2, 2, '702.07', 'Productos financieros', 'Intereses a favor de personas físicas extranjero', '0'"
                Case 975
                    strValores = "1.2, 2, '702.08', 'Productos financieros', 'Intereses a favor de personas morales nacional', '0'"
                Case 976
                    strValores = "1.2, 2, '702.09', 'Productos financieros', 'Intereses a favor de personas morales extranjero', '0'"
                Case 977
                    strValores = "1.2, 2, '702.10', 'Productos financieros', 'Otros productos financieros', '0'"
                Case 978
                    strValores = "1.2, 1, '703', 'Otros gastos', 'Otros gastos', '69'"
                ' '69' maps to '703'. '69.1' to '69.6' map in order to '703.01' to '703.06',
                ' '69.9' goes to '703.09' and '69.7' goes to '703.19'.
                Case 979
                    strValores = "1.2, 2, '703.01', 'Otros gastos', 'Pérdida en venta y/o baja de terrenos', '69.1'"
                Case 980
                    strValores = "1.2, 2, '703.02', 'Otros gastos', 'Pérdida en venta y/o baja de edificios', '69.2'"
                Case 981
                    strValores = "1.2, 2, '703.03', 'Otros gastos', 'Pérdida en venta y/o baja de maquinaria y equipo', '69.3'"
                Case 982
                    strValores = "1.2, 2, '703.04', 'Otros gastos', 'Pérdida en venta y/o baja de automóviles, autobuses, camiones de carga, tractocamiones, montacargas y remolques', '69.4'"
                Case 983
                    strValores = "1.2, 2, '703.05', 'Otros gastos', 'Pérdida en venta y/o baja de mobiliario y equipo de oficina', '69.5'"
                Case 984
                    strValores = "1.2, 2, '703.06', 'Otros gastos', 'Pérdida en venta y/o baja de equipo de cómputo', '69.6'"
                Case 985
                    strValores = "1.2, 2, '703.07', 'Otros gastos', 'Pérdida en venta y/o baja de equipo de comunicación', '0'"
                Case 986
                    strValores = "1.2, 2, '703.08', 'Otros gastos', 'Pérdida en venta y/o baja de activos biológicos, vegetales y semovientes', '0'"
                Case 987
                    strValores = "1.2, 2, '703.09', 'Otros gastos', 'Pérdida en venta y/o baja de otros activos fijos', '69.9'"
                Case 988
                    strValores = "1.2, 2, '703.10', 'Otros gastos', 'Pérdida en venta y/o baja de ferrocarriles', '0'"
                Case 989
                    strValores = "1.2, 2, '703.11', 'Otros gastos', 'Pérdida en venta y/o baja de embarcaciones', '0'"
                Case 990
                    strValores = "1.2, 2, '703.12', 'Otros gastos', 'Pérdida en venta y/o baja de aviones', '0'"
                Case 991
                    strValores = "1.2, 2, '703.13', 'Otros gastos', 'Pérdida en venta y/o baja de troqueles, moldes, matrices y herramental', '0'"
                Case 992
                    strValores = "1.2, 2, '703.14', 'Otros gastos', 'Pérdida en venta y/o baja de equipo de comunicaciones telefónicas', '0'"
                Case 993
                    strValores = "1.2, 2, '703.15', 'Otros gastos', 'Pérdida en venta y/o baja de equipo de comunicación satelital', '0'"
                Case 994
                    strValores = "1.2, 2, '703.16', 'Otros gastos', 'Pérdida en venta y/o baja de equipo de adaptaciones para personas con capacidades diferentes', '0'"
                Case 995
                    strValores = "1.2, 2, '703.17', 'Otros gastos', 'Pérdida en venta y/o baja de maquinaria y equipo de generación de energía de fuentes renovables o de sistemas de cogeneración de electricidad eficiente', '0'"
                Case 996
                    strValores = "1.2, 2, '703.18', 'Otros gastos', 'Pérdida en venta y/o baja de otra maquinaria y equipo', '0'"
                Case 997
                    strValores = "1.2, 2, '703.19', 'Otros gastos', 'Pérdida por enajenación de acciones', '69.7'"
                Case 998
                    strValores = "1.2, 2, '703.20', 'Otros gastos', 'Pérdida por enajenación de partes sociales', '0'"
                Case 999
                    strValores = "1.2, 2, '703.21', 'Otros gastos', 'Otros gastos', '0'"
                ' '704' and its 23 subcodes, Cases 1000 to 1023, carry '0'.
                Case 1000
                    strValores = "1.2, 1, '704', 'Otros productos', 'Otros productos', '0'"
                Case 1001
                    strValores = "1.2, 2, '704.01', 'Otros productos', 'Ganancia en venta y/o baja de terrenos', '0'"
                Case 1002
                    strValores = "1.2, 2, '704.02', 'Otros productos', 'Ganancia en venta y/o baja de edificios', '0'"
                Case 1003
                    strValores = "1.2, 2, '704.03', 'Otros productos', 'Ganancia en venta y/o baja de maquinaria y equipo', '0'"
                Case 1004
                    strValores = "1.2, 2, '704.04', 'Otros productos', 'Ganancia en venta y/o baja de automóviles, autobuses, camiones de carga, tractocamiones, montacargas y remolques', '0'"
                Case 1005
                    strValores = "1.2, 2, '704.05', 'Otros productos', 'Ganancia en venta y/o baja de mobiliario y equipo de oficina', '0'"
                Case 1006
                    strValores = "1.2, 2, '704.06', 'Otros productos', 'Ganancia en venta y/o baja de equipo de cómputo', '0'"
                Case 1007
                    strValores = "1.2, 2, '704.07', 'Otros productos', 'Ganancia en venta y/o baja de equipo de comunicación', '0'"
                Case 1008
                    strValores = "1.2, 2, '704.08', 'Otros productos', 'Ganancia en venta y/o baja de activos biológicos, vegetales y semovientes', '0'"
                Case 1009
                    strValores = "1.2, 2, '704.09', 'Otros productos', 'Ganancia en venta y/o baja de otros activos fijos', '0'"
                Case 1010
                    strValores = "1.2, 2, '704.10', 'Otros productos', 'Ganancia en venta y/o baja de ferrocarriles', '0'"
                Case 1011
                    strValores = "1.2, 2, '704.11', 'Otros productos', 'Ganancia en venta y/o baja de embarcaciones', '0'"
                Case 1012
                    strValores = "1.2, 2, '704.12', 'Otros productos', 'Ganancia en venta y/o baja de aviones', '0'"
                Case 1013
                    strValores = "1.2, 2, '704.13', 'Otros productos', 'Ganancia en venta y/o baja de troqueles, moldes, matrices y herramental', '0'"
                Case 1014
                    strValores = "1.2, 2, '704.14', 'Otros productos', 'Ganancia en venta y/o baja de equipo de comunicaciones telefónicas', '0'"
                Case 1015
                    strValores = "1.2, 2, '704.15', 'Otros productos', 'Ganancia en venta y/o baja de equipo de comunicación satelital', '0'"
                Case 1016
                    strValores = "1.2, 2, '704.16', 'Otros productos', 'Ganancia en venta y/o baja de equipo de adaptaciones para personas con capacidades diferentes', '0'"
                Case 1017
                    strValores = "1.2, 2, '704.17', 'Otros productos', 'Ganancia en venta de maquinaria y equipo de generación de energía de fuentes renovables o de sistemas de cogeneración de electricidad eficiente', '0'"
                Case 1018
                    strValores = "1.2, 2, '704.18', 'Otros productos', 'Ganancia en venta y/o baja de otra maquinaria y equipo', '0'"
                Case 1019
                    strValores = "1.2, 2, '704.19', 'Otros productos', 'Ganancia por enajenación de acciones', '0'"
                Case 1020
                    strValores = "1.2, 2, '704.20', 'Otros productos', 'Ganancia por enajenación de partes sociales', '0'"
                Case 1021
                    strValores = "1.2, 2, '704.21', 'Otros productos', 'Ingresos por estímulos fiscales', '0'"
                Case 1022
                    strValores = "1.2, 2, '704.22', 'Otros productos', 'Ingresos por condonación de adeudo', '0'"
                Case 1023
                    strValores = "1.2, 2, '704.23', 'Otros productos', 'Otros productos', '0'"
                ' The header '800' at rowNo 1024 starts the memo-account rows. Among them only
                ' '802' and its first subcode, which carry '75' and '75.1', and '806' and its
                ' first subcode, which carry '74' and '74.1', have old codes.
                Case 1024
                    strValores = "1.2, 0, '800', 'Cuentas de orden', 'Cuentas de orden', '0'"
                Case 1025
                    strValores = "1.2, 1, '801', 'UFIN del ejercicio', 'UFIN del ejercicio', '0'"
                Case 1026
                    strValores = "1.2, 2, '801.01', 'UFIN del ejercicio', 'UFIN', '0'"
                Case 1027
                    strValores = "1.2, 2, '801.02', 'UFIN del ejercicio', 'Contra cuenta UFIN', '0'"
                ' '75' and '75.1' map to '802' and '802.01'. The counter entry '802.02' carries
                ' '0'.
                Case 1028
                    strValores = "1.2, 1, '802', 'CUFIN del ejercicio', 'CUFIN del ejercicio', '75'"
                Case 1029
                    strValores = "1.2, 2, '802.01', 'CUFIN del ejercicio', 'CUFIN', '75.1'"
                Case 1030
                    strValores = "1.2, 2, '802.02', 'CUFIN del ejercicio', 'Contra cuenta CUFIN', '0'"
                Case 1031
                    strValores = "1.2, 1, '803', 'CUFIN de ejercicios anteriores', 'CUFIN de ejercicios anteriores', '0'"
                Case 1032
                    strValores = "1.2, 2, '803.01', 'CUFIN de ejercicios anteriores', 'CUFIN de ejercicios anteriores', '0'"
                Case 1033
                    strValores = "1.2, 2, '803.02', 'CUFIN de ejercicios anteriores', 'Contra cuenta CUFIN de ejercicios anteriores', '0'"
                Case 1034
                    strValores = "1.2, 1, '804', 'CUFINRE del ejercicio', 'CUFINRE del ejercicio', '0'"
                Case 1035
                    strValores = "1.2, 2, '804.01', 'CUFINRE del ejercicio', 'CUFINRE', '0'"
                Case 1036
                    strValores = "1.2, 2, '804.02', 'CUFINRE del ejercicio', 'Contra cuenta CUFINRE', '0'"
                Case 1037
                    strValores = "1.2, 1, '805', 'CUFINRE de ejercicios anteriores', 'CUFINRE de ejercicios anteriores', '0'"
                Case 1038
                    strValores = "1.2, 2, '805.01', 'CUFINRE de ejercicios anteriores', 'CUFINRE de ejercicios anteriores', '0'"
                Case 1039
                    strValores = "1.2, 2, '805.02', 'CUFINRE de ejercicios anteriores', 'Contra cuenta CUFINRE de ejercicios anteriores', '0'"
                ' '74' and '74.1' map to '806' and '806.01', so the old 74 and 75 also sit in
                ' reverse order here, like '55' and '54' in the equity rows.
                Case 1040
                    strValores = "1.2, 1, '806', 'CUCA del ejercicio', 'CUCA del ejercicio', '74'"
                Case 1041
                    strValores = "1.2, 2, '806.01', 'CUCA del ejercicio', 'CUCA', '74.1'"
                Case 1042
                    strValores = "1.2, 2, '806.02', 'CUCA del ejercicio', 'Contra cuenta CUCA', '0'"
                Case 1043
                    strValores = "1.2, 1, '807', 'CUCA de ejercicios anteriores', 'CUCA de ejercicios anteriores', '0'"
                Case 1044
                    strValores = "1.2, 2, '807.01', 'CUCA de ejercicios anteriores', 'CUCA de ejercicios anteriores', '0'"
                Case 1045
                    strValores = "1.2, 2, '807.02', 'CUCA de ejercicios anteriores', 'Contra cuenta CUCA de ejercicios anteriores', '0'"
                Case 1046
                    strValores = "1.2, 1, '808', 'Ajuste anual por inflación acumulable', 'Ajuste anual por inflación acumulable', '0'"
                Case 1047
                    strValores = "1.2, 2, '808.01', 'Ajuste anual por inflación acumulable', 'Ajuste anual por inflación acumulable', '0'"
                Case 1048
                    strValores = "1.2, 2, '808.02', 'Ajuste anual por inflación acumulable', 'Acumulación del ajuste anual inflacionario', '0'"
                Case 1049
                    strValores = "1.2, 1, '809', 'Ajuste anual por inflación deducible', 'Ajuste anual por inflación deducible', '0'"
                Case 1050
                    strValores = "1.2, 2, '809.01', 'Ajuste anual por inflación deducible', 'Ajuste anual por inflación deducible', '0'"
                Case 1051
                    strValores = "1.2, 2, '809.02', 'Ajuste anual por inflación deducible', 'Deducción del ajuste anual inflacionario', '0'"
                Case 1052
                    strValores = "1.2, 1, '810', 'Deducción de inversión', 'Deducción de inversión', '0'"
                Case 1053
                    strValores = "1.2, 2, '810.01', 'Deducción de inversión', 'Deducción de inversión', '0'"
                Case 1054
                    strValores = "1.2, 2, '810.02', 'Deducción de inversión', 'Contra cuenta deducción de inversiones', '0'"
                Case 1055
                    strValores = "1.2, 1, '811', 'Utilidad o pérdida fiscal en venta y/o baja de activo fijo', 'Utilidad o pérdida fiscal en venta y/o baja de activo fijo', '0'"
                Case 1056
                    strValores = "1.2, 2, '811.01', 'Utilidad o pérdida fiscal en venta y/o baja de activo fijo', 'Utilidad o pérdida fiscal en venta y/o baja de activo fijo', '0'"
                Case 1057
                    strValores = "1.2, 2, '811.02', 'Utilidad o pérdida fiscal en venta y/o baja de activo fijo', 'Contra cuenta utilidad o pérdida fiscal en venta y/o baja de activo fijo', '0'"
                Case 1058
                    strValores = "1.2, 1, '812', 'Utilidad o pérdida fiscal en venta acciones o partes sociales', 'Utilidad o pérdida fiscal en venta acciones o partes sociales', '0'"
                Case 1059
                    strValores = "1.2, 2, '812.01', 'Utilidad o pérdida fiscal en venta acciones o partes sociales', 'Utilidad o pérdida fiscal en venta acciones o partes sociales', '0'"
                Case 1060
                    strValores = "1.2, 2, '812.02', 'Utilidad o pérdida fiscal en venta acciones o partes sociales', 'Contra cuenta utilidad o pérdida fiscal en venta acciones o partes sociales', '0'"
                Case 1061
                    strValores = "1.2, 1, '813', 'Pérdidas fiscales pendientes de amortizar actualizadas de ejercicios anteriores', 'Pérdidas fiscales pendientes de amortizar actualizadas de ejercicios anteriores', '0'"
                Case 1062
                    strValores = "1.2, 2, '813.01', 'Pérdidas fiscales pendientes de amortizar actualizadas de ejercicios anteriores', 'Pérdidas fiscales pendientes de amortizar actualizadas de ejercicios anteriores', '0'"
                Case 1063
                    strValores = "1.2, 2, '813.02', 'Pérdidas fiscales pendientes de amortizar actualizadas de ejercicios anteriores', 'Actualización de pérdidas fiscales pendientes de amortizar de ejercicios anteriores', '0'"
                Case 1064
                    strValores = "1.2, 1, '814', 'Mercancías recibidas en consignación', 'Mercancías recibidas en consignación', '0'"
                Case 1065
                    strValores = "1.2, 2, '814.01', 'Mercancías recibidas en consignación', 'Mercancías recibidas en consignación', '0'"
                Case 1066
                    strValores = "1.2, 2, '814.02', 'Mercancías recibidas en consignación', 'Consignación de mercancías recibidas', '0'"
                Case 1067
                    strValores = "1.2, 1, '815', 'Crédito fiscal de IVA e IEPS por la importación de mercancías para empresas certificadas', 'Crédito fiscal de IVA e IEPS por la importación de mercancías para empresas certificadas', '0'"
                Case 1068
                    strValores = "1.2, 2, '815.01', 'Crédito fiscal de IVA e IEPS por la importación de mercancías para empresas certificadas', 'Crédito fiscal de IVA e IEPS por la importación de mercancías', '0'"
                Case 1069
                    strValores = "1.2, 2, '815.02', 'Crédito fiscal de IVA e IEPS por la importación de mercancías para empresas certificadas', 'Importación de mercancías con aplicación de crédito fiscal de IVA e IEPS', '0'"
                Case 1070
                    strValores = "1.2, 1, '816', 'Crédito fiscal de IVA e IEPS por la importación de activos fijos para empresas certificadas', 'Crédito fiscal de IVA e IEPS por la importación de activos fijos para empresas certificadas', '0'"
                Case 1071
                    strValores = "1.2, 2, '816.01', 'Crédito fiscal de IVA e IEPS por la importación de activos fijos para empresas certificadas', 'Crédito fiscal de IVA e IEPS por la importación de activo fijo', '0'"
                Case 1072
                    strValores = "1.2, 2, '816.02', 'Crédito fiscal de IVA e IEPS por la importación de activos fijos para empresas certificadas', 'Importación de activo fijo con aplicación de crédito fiscal de IVA e IEPS', '0'"
                ' '899' is the last header in code order, and both it and its two subcodes carry
                ' '0'.
                Case 1073
                    strValores = "1.2, 1, '899', 'Otras cuentas de orden', 'Otras cuentas de orden', '0'"
                Case 1074
                    strValores = "1.2, 2, '899.01', 'Otras cuentas de orden', 'Otras cuentas de orden', '0'"
                Case 1075
                    strValores = "1.2, 2, '899.02', 'Otras cuentas de orden', 'Contra cuenta otras cuentas de orden', '0'"
                ' Cases 1076 to 1079 add codes that belong inside the 401 and 402 groups but are
                ' listed at the end. The Case number only sets insertion order and the progress
                ' count, so new codes can be appended without renumbering the rows above.
                Case 1076
                    ' '401.04' to '401.06' fill the gap between '401.03' in Case 447 and '401.07'
                    ' in Case 448. On a database where all of Cases 1 to 1075 already exist, only
                    ' these late rows can still produce inserts in a run.
                    strValores = "1.2, 2, '401.04', 'Ingresos', 'Ventas y/o servicios gravados realizados en zona fronteriza norte', '0'"
                ' The rows of Cases 1076 to 1079 all carry '0', so they take no part in the
                ' remapping step that follows the loop.
                Case 1077
                    strValores = "1.2, 2, '401.05', 'Ingresos', 'Ventas y/o servicios gravados realizados en zona fronteriza norte de contado', '0'"
                Case 1078
                    strValores = "1.2, 2, '401.06', 'Ingresos', 'Ventas y/o servicios gravados realizados en zona fronteriza norte a crédito', '0'"
                ' '402.02' sits between '402.01' from Case 484 and '402.03' from Case 485. This is
                ' the last pass, and control then falls through to NextValidacion.
                Case 1079
                    ' ChrW(160) puts a non-breaking space before 'norte', not an ordinary space.
                    ' The stored name keeps that character, so any text lookup on this name must
                    ' use the same character. It holds no comma, so the split below is not
                    ' affected.
                    strValores = "1.2, 2, '402.02', 'Devoluciones, descuentos o bonificaciones sobre ingresos', 'Devoluciones, descuentos o bonificaciones sobre ventas y/o servicios en zona fronteriza" & ChrW(160) & "norte', '0'"
                Case Else
                    ' This branch runs only for an index with no Case of its own. It leaves the
                    ' loop at once, so a gap in the numbering would skip every later catalog row
                    ' and go straight to the remapping step.
                    GoTo NextValidacion
            End Select
            'Si no existe el registro, se inserta
            arrValor = Split(strValores, ", ")
            ' Element 2 of the split is the grouping code with its quotes, so the filter compares
            ' text. For example, "1.2, 2, '101.01', 'Caja', 'Caja y efectivo', '1.1'" gives
            ' arrValor(2) = "'101.01'" and the filter CodAgrup='101.01'. Names containing ", "
            ' split into extra pieces, but those pieces come after element 2 and are never read
            ' here.
            drArray = ds.Tables("Catalogo_SAT").Select("CodAgrup=" & arrValor(2))
            ' Count is 0 only when no row of the snapshot has this CodAgrup. The snapshot was
            ' loaded with a WHERE on Version, so a code stored only under another Version counts
            ' as absent and is inserted as version 1.2. A match skips the row without comparing
            ' names or CodAgrupAnt, so an edited value string does not change a stored row.
            If drArray.Count = 0 Then
                ' The column list fixes the order that every value string above must follow.
                strSqlQuery = "INSERT INTO Catalogo_SAT (Version, Nivel, CodAgrup, TipoCuenta, NombreCuenta, CodAgrupAnt) VALUES ("
                ' Worked example: for rowNo 1 the finished text is INSERT INTO Catalogo_SAT
                ' (Version, Nivel, CodAgrup, TipoCuenta, NombreCuenta, CodAgrupAnt) VALUES (1.2,
                ' 0, '100', 'Activo', 'Activo', '0'). The 1.2 goes in as a SQL numeric literal
                ' written with a dot.
                strSqlQuery = strSqlQuery & strValores & ")"
                ' Each insert gets a fresh command on cnnEMA. Unlike Fill, ExecuteNonQuery does
                ' not open the connection itself, so cnnEMA must already be open when the first
                ' missing row is reached.
                cmd = New OleDb.OleDbCommand(strSqlQuery, cnnEMA)
                ' A failing insert jumps to the handler, which skips both the remaining inserts
                ' and the whole remapping step.
                cmd.ExecuteNonQuery()
            End If
            ' Cleared after each pass. The next pass assigns it again from Select before reading
            ' it.
            drArray = Nothing
        Next
' Reached when the loop ends, or earlier from Case Else. The remapping below runs either way.
NextValidacion:
        'Actualiza Codigos Agrupadores
        strSqlQuery = "SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.CodAgrup, Catalogo_SAT.CodAgrup AS CSATCodAgrup"
        ' The join is not limited to Version 1.2, so rows of any version in Catalogo_SAT take
        ' part. When several rows share the same CodAgrupAnt, the account comes back once per row.
        ' It is updated once per match, and the last row read sets the final code.
        strSqlQuery = strSqlQuery & " FROM Catalogo_SAT INNER JOIN Catalogo_Cuentas ON Catalogo_SAT.CodAgrupAnt = Catalogo_Cuentas.CodAgrup"
        ' '0' is compared as text and marks an account with no grouping code. Without this filter
        ' those accounts would join to every catalog row whose CodAgrupAnt is '0'.
        strSqlQuery = strSqlQuery & " WHERE (Catalogo_Cuentas.CodAgrup <> '0')"
        ' Replaces the first adapter with one for the join query. Every CodAgrupAnt listed above
        ' is either '0' or an old code such as '1', '44.4' or '75.1', and every new code starts at
        ' '100'. An account already rewritten by an earlier run is therefore not matched again by
        ' these rows.
        dt = New OleDb.OleDbDataAdapter(strSqlQuery, cnnEMA)
        ' Set again because this is a new adapter object. The setting does not carry over from the
        ' adapter replaced just above.
        dt.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' A new DataSet, so the catalog snapshot from the first phase is released and only the
        ' joined table is held here.
        ds = New DataSet
        ' "Catalogo_Cuentas" here names only the in-memory table of joined rows. The loop below
        ' reads it by that name.
        dt.Fill(ds, "Catalogo_Cuentas")
        ' The loop walks the in-memory copy filled just above. The updates write to the database
        ' only, so the joined rows being read do not change while the loop runs.
        For Each dRow As DataRow In ds.Tables("Catalogo_Cuentas").Rows
            ' OleDb parameters are bound by position, not by name. The first AddWithValue fills
            ' the first ? (CodAgrup) and the second fills the ? in the WHERE clause (IdCta), so
            ' the two calls must stay in this order.
            strSqlQuery = "UPDATE Catalogo_Cuentas SET CodAgrup = ? WHERE (IdCta = ?)"
            ' One new command for each joined row. The values are passed as parameters rather than
            ' pasted into the SQL text as the inserts above are, so the old and new codes need no
            ' quoting here.
            cmd = New OleDb.OleDbCommand(strSqlQuery, cnnEMA)
            ' Worked trace: an account with CodAgrup '2.1' joins to the row of Case 6, and this
            ' parameter carries '102.01' into the UPDATE.
            cmd.Parameters.AddWithValue("@CodAgrup", dRow("CSATCodAgrup"))
            ' IdCta comes from the same joined row, so each update touches only the account that
            ' produced that row. Two accounts sharing the old code '2.1' each have their own
            ' joined row and their own UPDATE.
            cmd.Parameters.AddWithValue("@IdCta", dRow("IdCta"))
            ' A failing update stops the loop; accounts updated before it keep their new codes.
            cmd.ExecuteNonQuery()
        Next

        ' Drops the reference to the joined snapshot once every update has run.
        ds = Nothing
        ' Drops the adapter reference. Fill leaves cnnEMA in the state it found it, so the
        ' connection stays as the caller left it.
        dt = Nothing
        ' Clears the pieces split from the last value string read in the loop.
        arrValor = Nothing
        ' This path also returns False, the same value the error exit returns.
        Return False

' The error exit shows one message box with the base text and, when an error number is set, that
' number and its description.
Error_Handler:
        ' The label is reached only through the On Error jump, because the normal path returns
        ' just above. Err therefore still holds the number of the call that failed.
        If Err.Number <> 0 Then
            ' Str leaves a leading space for a non-negative number. For example, Err.Number 5
            ' gives "Error #  5" with two spaces.
            strError &= vbNewLine & "Error # " & Str(Err.Number) & "; " & Err.Description
        End If
        ' MsgBox is modal, so the function does not return until the user closes the box. The
        ' Information style shows an information icon, whatever the error was.
        MsgBox(strError, MsgBoxStyle.Information, "Datos del Catalogo de Cuentas SAT")
        Return False
        Resume
    End Function
End Module

Partial Module modEMA
    ''' <summary>
    ''' Binds the póliza types of the open year (Poliza_Tipos, without the opening-balance type INI)
    ''' to cb in the order ING, EGR, DIA, ORD, EST: ValueMember TipoPoliza, DisplayMember Tipo.
    ''' Returns False when loaded and True on error.
    ''' </summary>
    Public Function pfrEM_TipoPolizas(cb As ComboBox) As Boolean
        On Error GoTo L0
        Dim adptr As New OleDb.OleDbDataAdapter("SELECT * FROM Poliza_Tipos WHERE (TipoPoliza <> 'INI')", cnnEMA)
        adptr.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim ds As New DataSet
        adptr.Fill(ds, "Poliza_Tipos")
        adptr.Dispose()
        Dim dt As DataTable = ds.Tables("Poliza_Tipos").Clone
        dt.TableName = "Tipos"
        For Each sTipo As String In {"ING", "EGR", "DIA", "ORD", "EST"}
            For Each r As DataRow In ds.Tables("Poliza_Tipos").Select("TipoPoliza = '" & sTipo & "'")
                dt.ImportRow(r)
            Next
        Next
        For Each r As DataRow In ds.Tables("Poliza_Tipos").Rows
            If dt.Rows.Find(r("TipoPoliza")) Is Nothing Then dt.ImportRow(r)
        Next
        ds.Tables.Add(dt)
        cb.DataSource = Nothing
        cb.Items.Clear()
        cb.DisplayMember = "Tipo"
        cb.ValueMember = "TipoPoliza"
        cb.DataSource = dt
        Return False
L0:
        MsgBox("Error al cargar los tipos de pólizas" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "Tipos de pólizas")
        Return True
    End Function

    ''' <summary>
    ''' The póliza type code for a type name ("Ingreso" gives "ING"); a code is given back as it is.
    ''' Unknown text is returned unchanged.
    ''' </summary>
    Public Function pfrEM_TipoPolizaStr2(s As String) As String
        On Error GoTo L0
        Dim adptr As New OleDb.OleDbDataAdapter("SELECT TipoPoliza FROM Poliza_Tipos WHERE (Tipo = ? OR TipoPoliza = ?)", cnnEMA)
        adptr.SelectCommand.Parameters.AddWithValue("Tipo", "" & s)
        adptr.SelectCommand.Parameters.AddWithValue("TipoPoliza", "" & s)
        Dim ds As New DataSet
        adptr.Fill(ds, "Poliza_Tipos")
        adptr.Dispose()
        If ds.Tables("Poliza_Tipos").Rows.Count > 0 Then Return ds.Tables("Poliza_Tipos").Rows(0)("TipoPoliza").ToString
        Return "" & s
L0:
        Return "" & s
    End Function

    ''' <summary>
    ''' SAT c_RegimenFiscal list for moral persons (boPM) or physical persons: ValueMember Id is
    ''' the integer code, DisplayMember Regimen shows "code - name".
    ''' </summary>
    Public Sub pfrEM_RegimenesFiscales(cb As ComboBox, boPM As Boolean)
        Dim aRegimen() As String
        If boPM Then
            aRegimen = {"601|General de Ley Personas Morales", "603|Personas Morales con Fines no Lucrativos",
                        "620|Sociedades Cooperativas de Producción que optan por diferir sus ingresos",
                        "622|Actividades Agrícolas, Ganaderas, Silvícolas y Pesqueras", "623|Opcional para Grupos de Sociedades",
                        "624|Coordinados", "626|Régimen Simplificado de Confianza"}
        Else
            aRegimen = {"605|Sueldos y Salarios e Ingresos Asimilados a Salarios", "606|Arrendamiento",
                        "607|Régimen de Enajenación o Adquisición de Bienes", "608|Demás ingresos",
                        "611|Ingresos por Dividendos (socios y accionistas)",
                        "612|Personas Físicas con Actividades Empresariales y Profesionales", "614|Ingresos por intereses",
                        "615|Régimen de los ingresos por obtención de premios", "616|Sin obligaciones fiscales",
                        "621|Incorporación Fiscal",
                        "625|Régimen de las Actividades Empresariales con ingresos a través de Plataformas Tecnológicas",
                        "626|Régimen Simplificado de Confianza"}
        End If
        Dim dt As New DataTable("Regimenes")
        dt.Columns.Add("Id", GetType(Integer))
        dt.Columns.Add("Regimen", GetType(String))
        For Each s As String In aRegimen
            dt.Rows.Add(CInt(Split(s, "|")(0)), Replace(s, "|", " - "))
        Next
        cb.DataSource = Nothing
        cb.DisplayMember = "Regimen"
        cb.ValueMember = "Id"
        cb.DataSource = dt
    End Sub

    ''' <summary>
    ''' ISR determination types of the open year (ISR_Tipo_Determina): ValueMember IdTipoDetermina,
    ''' DisplayMember Tipo_Determina.
    ''' </summary>
    Public Sub pfrEM_ISR_Determina(cb As ComboBox)
        On Error GoTo L0
        Dim adptr As New OleDb.OleDbDataAdapter("SELECT * FROM ISR_Tipo_Determina ORDER BY IdTipoDetermina", cnnEMA)
        adptr.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim ds As New DataSet
        adptr.Fill(ds, "ISR_Tipo_Determina")
        adptr.Dispose()
        cb.DataSource = Nothing
        cb.DisplayMember = "Tipo_Determina"
        cb.ValueMember = "IdTipoDetermina"
        cb.DataSource = ds.Tables("ISR_Tipo_Determina")
        Exit Sub
L0:
        MsgBox("Error al cargar los tipos de determinación del ISR" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "Determinación del ISR")
    End Sub

    ''' <summary>
    ''' Catalog levels (2 to 4) up to which accounts take part in the ISR determination: the value
    ''' is the level.
    ''' </summary>
    Public Sub pfrEM_ISR_Niveles_Determina(cb As ComboBox)
        Dim dt As New DataTable("Niveles")
        dt.Columns.Add("Id", GetType(Integer))
        dt.Columns.Add("Nivel", GetType(String))
        For i As Integer = 2 To 4
            dt.Rows.Add(i, "Nivel " & i)
        Next
        cb.DataSource = Nothing
        cb.DisplayMember = "Nivel"
        cb.ValueMember = "Id"
        cb.DataSource = dt
    End Sub
End Module

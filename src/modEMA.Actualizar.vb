' Brings a company's database up to the current layout, one numbered step at a time, inside the
' single function pfrEMA_Actualiza. The caller passes the version last recorded for the database.
' Steps sit in groups behind the thresholds 1.3, 1.6, 1.8 and 2, so an older database runs more
' groups, one after another. In each step a table's schema is read through the shared connection
' cnnEMA, and columns are added, tables created or rebuilt, or catalog rows inserted only when
' that probe shows them absent, so most steps can run again without changing anything. The local
' dVerAct follows the last finished step and is written to DatosGenerales on both the normal and
' the error path. The result is False when the end is reached normally and True once the error
' handler has run.
Imports System.Data.OleDb
Imports System.Math
Imports ACE
Imports Newtonsoft.Json.Linq
Partial Module modEMA

    ''' <summary>
    ''' dVersion decides which groups run. A value of zero or less also makes step 1.10 reload the
    ''' SAT account catalog even when its table already has the newer layout. cnnEMA must be open
    ''' before the call: the DDL and UPDATE commands use ExecuteNonQuery, which does not open a
    ''' closed connection the way DataAdapter.Fill does. Later steps read tables and columns that
    ''' earlier ones make; for example 1.251 needs 1.25, and 1.39 uses the codes seeded in 1.37 and
    ''' 1.38. A new step therefore belongs at the end of its group, with a dVerAct value above the
    ''' last one.
    ''' </summary>
    Public Function pfrEMA_Actualiza(dVersion As Double) As Boolean

        ' Reassigned at the start of each step so that the message box in the handler names the
        ' step that failed; the handler appends Err.Number and Err.Description to it. A new step
        ' that does not set it would report its failures under the label of the step before it.
        Dim sMsg As String = "Error al actualizar los datos de la empresa actual"
        ' Holds each SQL text in turn. In the catalog steps from 1.30 onward it also works as a
        ' flag: it ends up holding a marker such as "SAT_Bancos_Cargar" only when that catalog
        ' must be loaded, and the If that follows compares against the marker. Moving one of those
        ' assignments changes whether a load happens.
        Dim sSQL As String = ""
        ' Usually the name of the column being probed. Step 1.07 and the ISR seed steps reuse it
        ' for seed codes and texts, and the catalog loads reuse it for the path of the external
        ' catalog file.
        Dim sNomCampo As String = ""
        ' Receives the probed column's name. Most probes leave it untouched when the column is
        ' missing, so the test sNomCampo <> sVer then compares against whatever the previous step
        ' stored, and it works because that leftover is a different name. Steps 1.04, 1.19, 1.61,
        ' 1.62 and 1.82 preset it first, so their outcome does not depend on the step before them.
        Dim sVer As String = ""
        Dim sNomTabla As String = ""
        ' MaxLength of a text column, read by the widening steps 1.08, 1.11, 1.17 and 1.29. Only a
        ' length below the target triggers ALTER COLUMN, so these steps can make a column longer
        ' but never shorter.
        Dim iLen As Integer
        ' Set from a row count in steps 1.76, 1.77 and 1.79. In 1.79 it is True when Catalogo_SAT
        ' has to be rebuilt, not when a matching row exists.
        Dim bExiste As Boolean = False
        ' Replaced with a new adapter in almost every step and disposed at the step's end.
        ' MissingSchemaAction must be AddWithKey wherever Rows.Find or a MaxLength check follows
        ' the Fill.
        Dim adpCnfg As New OleDbDataAdapter
        ' The same DataSet object serves every step up to the final DatosGenerales update. Dispose
        ' is called on it after each step, but the variable still points to it and later Fill
        ' calls load into it. A table name filled in an earlier step is therefore filled again
        ' into the DataTable already there, and where a primary key is known Fill merges rows by
        ' key instead of adding copies.
        Dim dstCnfg As New DataSet
        Dim drwCnfg As DataRow
        ' Assigned only in the two DatosGenerales updates at the end. The inserts inside the steps
        ' create their own OleDbCommandBuilder on adpCnfg.
        Dim cmbCnfg As New OleDbCommandBuilder
        ' Each DDL statement and UPDATE runs as a new OleDbCommand on cnnEMA through
        ' ExecuteNonQuery, and any failure it raises goes to ErrTag with the current sMsg.
        Dim cmdCnfg As New OleDbCommand
        ' Connection to the external catalog file used by the bank, currency and payment-method
        ' loads. Each load opens it, closes it and sets it to Nothing. If a load fails midway, the
        ' error handler closes it; its Is Nothing test is needed because a finished load leaves
        ' the variable at Nothing.
        Dim cnxCnfg As New OleDbConnection
        ' adpExt and dstExt read the source tables SAT_Bancos_01, SAT_Moneda_01 and
        ' SAT_MetodoPago_01 from the external file. Unlike dstCnfg, dstExt is replaced by a new
        ' DataSet for each load, so source rows never mix with the company tables.
        Dim adpExt As New OleDbDataAdapter
        Dim dstExt As New DataSet
        ' Row from the external source during a catalog copy; step 1.07 also uses it to hold the
        ' result of Rows.Find.
        Dim drwExt As DataRow
        '
        Dim dVerAct As Double
        '
        On Error GoTo ErrTag

        ' First group, for databases recorded below 1.3. dVerAct starts at 0 and is raised as each
        ' step finishes, so after a failure the bookkeeping at the end stores the last step that
        ' completed. A database recorded at 2 or later skips all four groups and leaves dVerAct at
        ' 0, so DatosGenerales.Actualiza is only raised if it held less than 0.
        If dVersion < 1.3 Then

            ' ----------------------------------------------
            ' Agrega los campos al archivo de los datos de la Póliza
            ' ----------------------------------------------
            '   Campos:
            '       IdMovCFDI               Para el Paso 1.05
            '       MovVerif                Para el Paso 1.01
            ' ----------------------------------------------
            sMsg = "Error al verificar los Movimiento de la Póliza. Paso 1.01"
            ' Names the table for the SELECT, the Fill and the ALTER that follow. The probe used
            ' here (fill the schema, read ColumnName under Resume Next, compare with sNomCampo)
            ' repeats with small changes in most steps below.
            sNomTabla = "Poliza_Movimiento"
            ' Only the schema that Fill loads is used in this step, never the rows, so the value
            ' in the filter matters only in limiting what is fetched.
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovPoliza = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            ' AddWithKey makes Fill also load the primary key and the text column lengths. The
            ' later Rows.Find lookups and MaxLength checks depend on both; with the default action
            ' the key would be absent and Find would throw.
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            ' This Fill runs under On Error GoTo ErrTag, so if the Poliza_Movimiento table is
            ' absent the whole update stops here rather than creating it. Steps that may create
            ' their table wrap the Fill in Resume Next instead.
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.01
            ' ---------------------------------
            sNomCampo = "MovVerif"
            ' Columns(name) returns Nothing for an unknown column, so reading ColumnName raises an
            ' error. Resume Next swallows it and sVer keeps its earlier value, which is "" on this
            ' first step. Example: if MovVerif exists, sVer becomes "MovVerif" and the ALTER below
            ' is skipped.
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            ' Restoring GoTo ErrTag straight after the probe means a later failure, such as a
            ' rejected ALTER, stops the update instead of being skipped silently.
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' LOGICAL is the Jet Yes/No type. Rows already in the table get False in the new
                ' column, since a Yes/No value is never Null in Jet.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " LOGICAL"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            ' dVerAct is raised only after the step's work is done. If step 1.02 fails, the
            ' bookkeeping at the end records 1.01 as reached.
            dVerAct = 1.01
            ' Format with "0.00" shows two decimals, so sub-steps such as 1.251 or 1.551 appear on
            ' the status text as 1.25 and 1.55.
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            ' DoEvents lets the menu form repaint its status text between steps. It also processes
            ' any other pending window input while the update is running.
            Application.DoEvents()

            ' ----------------------------------------------
            ' Agrega los campos de la Balanza
            ' ----------------------------------------------
            '	Campos:
            '       Periodo                 Para el Paso 1.02
            '       PeriodoTxt              Para el Paso 1.02
            ' ----------------------------------------------
            sMsg = "Error al verificar la Balanza. Paso 1.02"
            sNomTabla = "Balanza"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdBalanza = 0 )"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.02
            ' ---------------------------------
            sNomCampo = "Periodo"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Periodo and PeriodoTxt are added by one ALTER, yet only Periodo is probed. A
                ' table that has Periodo but no PeriodoTxt is left as it is, so the two columns
                ' have to stay together in any change to this step.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " DATE, PeriodoTxt TEXT(50)"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            dVerAct = 1.02
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Agrega los campos al archivo de los Movimientos de la Balanza
            ' ----------------------------------------------
            '	Campos:
            '       Exportar                Para el Paso 1.03
            ' ----------------------------------------------
            sMsg = "Error al verificar los movimientos de la balanza. Paso 1.03"
            ' Balanza_Movimientos receives the same Yes/No Exportar column that step 1.21 later
            ' adds to Poliza; each table is probed on its own.
            sNomTabla = "Balanza_Movimientos"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovBalanza = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.03
            ' ---------------------------------
            sNomCampo = "Exportar"
            On Error Resume Next
            ' sVer arrives here holding "Periodo", "MovVerif" or "", none of which equals
            ' "Exportar", so when the column is absent the test below still sees a mismatch and
            ' the ALTER runs.
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " LOGICAL"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            ' Err.Clear drops the error left by a swallowed probe, so a stale Err.Number is not
            ' carried into a later entry to ErrTag that comes through GoTo rather than through a
            ' raised error.
            Err.Clear()
            dVerAct = 1.03
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Modificar los campos del Movimiento de la Póliza
            ' ----------------------------------------------
            '	Campos:
            '       Haber               Para el Paso 1.04
            ' ----------------------------------------------
            sMsg = "Error al verificar la Balanza. Paso 1.04"
            ' Poliza_Movimiento is loaded again. dstCnfg already holds a table of that name from
            ' step 1.01, so Fill loads into that DataTable and its columns are refreshed from the
            ' database.
            sNomTabla = "Poliza_Movimiento"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovPoliza = 0 )"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.04
            ' ---------------------------------
            sNomCampo = "Haber"
            ' Cleared because this step tests a data type, not a name: sVer is set to "Haber" only
            ' when the column maps to System.Double.
            sVer = ""
            ' No Resume Next surrounds this line, so a table without a Haber column raises here
            ' and goes to ErrTag. Example: a Jet Currency column is read as Decimal, DataType.Name
            ' is "Decimal", sVer stays "" and the ALTER below turns the column into DOUBLE.
            If dstCnfg.Tables(sNomTabla).Columns(sNomCampo).DataType.Name = "Double" Then
                sVer = sNomCampo
            End If
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' ALTER COLUMN converts the existing values in place. A column already of type
                ' DOUBLE never reaches this line because the type test above skips it.
                sSQL = "ALTER TABLE " & sNomTabla & " ALTER COLUMN " & sNomCampo & " DOUBLE"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            dVerAct = 1.04
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Crea el archivo de los Movimientos de los CFDI asignados a la Póliza
            ' ----------------------------------------------
            '	Campos:
            '       IdMovCFDI                           Para el Paso 1.05
            '       IdPoliza                            Para el Paso 1.05
            '       IdXML                               Para el Paso 1.05
            '       IdClie                              Para el Paso 1.05
            '       IdProv                              Para el Paso 1.05
            '       Tipo_CFDI                           Para el Paso 1.05
            '       UUID_CFDI                           Para el Paso 1.05
            '       RFC                                 Para el Paso 1.05
            '       MontoTotal                          Para el Paso 1.05
            '       Moneda                              Para el Paso 1.05
            '       TipCamb                             Para el Paso 1.05
            ' ----------------------------------------------
            sMsg = "Error al verificar los Movimientos de los CFDI asignados a la Póliza. Paso 1.05"
            ' Poliza_CFDI may not exist yet, so Resume Next is set before the adapter is built.
            ' When the table is absent, Fill fails, no Poliza_CFDI table appears in dstCnfg, and
            ' the ColumnName read below also fails silently.
            sNomTabla = "Poliza_CFDI"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovCFDI = 0)"
            ' From here to the restored GoTo, every error is swallowed, including one from the
            ' adapter constructor.
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.05
            ' ---------------------------------
            sNomCampo = "IdMovCFDI"
            ' sVer arrives holding "Haber" or "" from step 1.04. When the table is absent the
            ' names therefore differ and CREATE TABLE runs; when it exists, sVer becomes
            ' "IdMovCFDI" and creation is skipped.
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' COUNTER gives an AutoNumber primary key. Besides the listed fields the table
                ' gets IdMovPoliza LONG. Steps 1.08, 1.09 and 1.11 read and alter this table
                ' without Resume Next, so they depend on it existing by then.
                sSQL = "CREATE TABLE " & sNomTabla & " " &
                    "(" &
                        "IdMovCFDI COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                        "IdPoliza LONG, " &
                        "IdMovPoliza LONG, " &
                        "IdXML LONG, " &
                        "IdClie LONG, " &
                        "IdProv LONG, " &
                        "Tipo_CFDI TEXT(50), " &
                        "UUID_CFDI TEXT(50), " &
                        "RFC TEXT(15), " &
                        "MontoTotal DOUBLE, " &
                        "Moneda TEXT(15), " &
                        "TipCamb DOUBLE" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            ' Needed because the probe above fails on purpose when the table is absent, and that
            ' error would otherwise stay in Err.
            Err.Clear()
            '
            dVerAct = 1.05
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Agrega el campo RFC al archivo del Catálogo de Cuentas
            ' ----------------------------------------------
            '	Campos:
            '       RFC                                 Para el Paso 1.06
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.06"
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.06
            ' ---------------------------------
            sNomCampo = "RFC"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' RFC is added as TEXT(30). The UPDATE that follows has no WHERE and overwrites
                ' every row with an empty string, which only makes sense because the column was
                ' created a moment before.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " TEXT(30)"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = ''"
                ' Step 1.29 later widens RFC to 30 characters in databases where it was created
                ' shorter.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.06
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Agrega los registros al archivo de los Tipos de Cuentas Especiales
            ' ----------------------------------------------
            '	Campos:
            '       --                                  Para el Paso 1.07
            ' ----------------------------------------------
            sMsg = "Error al verificar los Tipos de Cuentas del Catálogo Especiales. Paso 1.07"
            ' The whole table is loaded here, not just its schema, because Rows.Find below checks
            ' which codes already exist. Find works only because AddWithKey brought in the table's
            ' primary key.
            sNomTabla = "Catalogo_CtaEspeciales"
            sSQL = "SELECT * FROM " & sNomTabla
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            ' This Fill is not under Resume Next, so the update stops here if
            ' Catalogo_CtaEspeciales is absent; no step creates this table.
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' Choose is 1-based, so lP = 1, 2 and 3 pick "ING", "IEPS" and "SSA_Re". The Choose
            ' for names below uses the same index, so the two lists must stay in the same order.
            For lP As Integer = 1 To 3
                sNomCampo = Choose(lP, "ING", "IEPS", "SSA_Re")

                sSQL = "IdCtaEspecial" & " = '" & sNomCampo & "'"
                ' Find matches the code against the primary key loaded by AddWithKey and returns
                ' Nothing when no row has it.
                drwExt = dstCnfg.Tables(sNomTabla).Rows.Find(sNomCampo)
                ' Only codes that are absent are inserted, so running the step again inserts
                ' nothing. Example: a table holding ING and IEPS gets a single INSERT, for SSA_Re.
                If drwExt Is Nothing Then
                    sVer = Choose(lP, "Cuenta de Mayor de Ingresos", "IEPS Trasladado", "ISR Sueldos, Salarios")

                    ' The values are pasted into the SQL between single quotes, so a seed text
                    ' added here must not contain an apostrophe. The row goes straight to the
                    ' database; dstCnfg does not receive it.
                    sSQL = "INSERT INTO " & sNomTabla & "(IdCtaEspecial, NomCtaEspecial)"
                    sSQL = sSQL & " VALUES ('" & sNomCampo & "', '" & sVer & "')"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                End If
            Next lP

            ' ---------------------------------
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            '
            dVerAct = 1.07
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Agrega los datos al archivo de los Movimientos de los CFDI asignados a la Póliza
            ' ----------------------------------------------
            '	Campos:
            '       Tipo_CFDI                           Para el Paso 1.08
            ' ----------------------------------------------
            sMsg = "Error al verificar los Movimientos de los CFDI asignados a la Póliza. Paso 1.08"
            sNomTabla = "Poliza_CFDI"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovCFDI = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.08
            ' ---------------------------------
            sNomCampo = "Tipo_CFDI"
            ' Read from the schema loaded by AddWithKey. A non-text column reports -1, which also
            ' passes the test below. Example: a TEXT(15) column gives 15, below 50, and is
            ' widened; a column of 50 characters or more is left alone.
            iLen = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).MaxLength
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If iLen < 50 Then
                ' Widening a text column keeps its values. Nothing here narrows a column.
                sSQL = "ALTER TABLE " & sNomTabla & " ALTER COLUMN Tipo_CFDI TEXT(50)"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.08
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Crea los campos al archivo de los Movimientos de los CFDI asignados a la Póliza
            ' ----------------------------------------------
            '	Campos:
            '       Emisor                              Para el Paso 1.09
            '       RFC_Receptor                        Para el Paso 1.09
            '       Receptor                            Para el Paso 1.09
            '       FechaCertificacion                  Para el Paso 1.09
            '       Trasladados                         Para el Paso 1.09
            '       Retenciones                         Para el Paso 1.09
            ' ----------------------------------------------
            sMsg = "Error al verificar los Movimientos de los CFDI asignados a la Póliza. Paso 1.08"
            sNomTabla = "Poliza_CFDI"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovCFDI = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.09
            ' ---------------------------------
            sNomCampo = "Emisor"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Six columns are added by one ALTER while only Emisor is probed. A table that
                ' already has Emisor is assumed to hold the other five as well.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " TEXT(200), " &
                    "RFC_Receptor TEXT(15), " &
                    "Receptor TEXT(200), " &
                    "FechaCertificacion DATE, " &
                    "Trasladados TEXT(200), " &
                    "Retenciones TEXT(200)"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.09
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualiza el Catálogo de cuentas del SAT
            ' ----------------------------------------------
            '	Campos:
            '       IdCtaSAT                            Para el Paso 1.095
            '       CodAgrupAnt                         Para el Paso 1.10
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catalogo de cuentas del SAT. Paso 1.095"
            ' Catalogo_SATv100 takes a copy of Catalogo_SAT before step 1.10 may drop and rebuild
            ' Catalogo_SAT, so this step must stay ahead of 1.10. Once the copy table exists, its
            ' probe finds IdCtaSAT and the copy is not made again.
            sNomTabla = "Catalogo_SATv100"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCtaSAT = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            ' Resume Next is set after the adapter is built and before Fill; with an absent table
            ' Fill is the call that fails.
            On Error Resume Next
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.095
            ' ---------------------------------
            sNomCampo = "IdCtaSAT"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                sSQL = "CREATE TABLE " & sNomTabla & " " &
                    "(" &
                        "IdCtaSAT COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                        "CodAgrup TEXT(10), " &
                        "TipoCuenta TEXT(30), " &
                        "TipoCuenta2 TEXT(30), " &
                        "NombreCuenta TEXT(100)" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "INSERT INTO " & sNomTabla & " SELECT * FROM Catalogo_SAT"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.095
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualiza el Catálogo de cuentas del SAT
            ' ----------------------------------------------
            '	Campos:
            '       CodAgrupAnt                         Para el Paso 1.10
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catalogo de cuentas del SAT. Paso 1.10"
            sNomTabla = "Catalogo_SAT"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCtaSAT = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.10
            ' ---------------------------------
            sNomCampo = "CodAgrupAnt"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' When CodAgrupAnt is absent, the old catalog is dropped with its rows and
                ' recreated with Version, Nivel and CodAgrupAnt. Its rows come back only through
                ' pfrSAT_CatalogoCuentas_130 below, so a failure in between leaves the table
                ' empty.
                sSQL = "DROP TABLE " & sNomTabla
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()

                sSQL = "CREATE TABLE " & sNomTabla & " " &
                    "(" &
                        "IdCtaSAT COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                        "Version DOUBLE, " &
                        "Nivel INTEGER, " &
                        "CodAgrup TEXT(10), " &
                        "TipoCuenta TEXT(200), " &
                        "NombreCuenta TEXT(200), " &
                        "CodAgrupAnt TEXT(10)" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()

                ' A True result from pfrSAT_CatalogoCuentas_130 is treated as failure. GoTo ErrTag
                ' jumps to the handler, which shows a message only when Err.Number is set, and the
                ' function then returns True.
                If pfrSAT_CatalogoCuentas_130() Then
                    GoTo ErrTag
                End If
            Else
                ' When the table already has the new layout, a dVersion of zero or less still
                ' calls the same loader, so a caller that passes 0 gets the catalog loaded without
                ' the table being dropped first.
                If dVersion <= 0 Then
                    If pfrSAT_CatalogoCuentas_130() Then
                        GoTo ErrTag
                    End If
                End If
            End If
            Err.Clear()
            '
            dVerAct = 1.1
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Modificar los Movimientos de los CFDI asignados a la Póliza
            ' ----------------------------------------------
            '	Campos:
            '       Moneda                              Para el Paso 1.11
            ' ----------------------------------------------
            sMsg = "Error al verificar los Movimientos de los CFDI asignados a la Póliza. Paso 1.11"
            sNomTabla = "Poliza_CFDI"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovCFDI = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.11
            ' ---------------------------------
            sNomCampo = "Moneda"
            ' Step 1.05 already creates Moneda as TEXT(15), so this widening only changes tables
            ' that were made with a shorter Moneda.
            iLen = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).MaxLength
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If iLen < 15 Then
                ' Example: a Moneda of TEXT(3) gives iLen 3, below 15, and is widened to TEXT(15).
                sSQL = "ALTER TABLE " & sNomTabla & " ALTER COLUMN " & sNomCampo & " TEXT(15)"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.11
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Crea el archivo de los Certificados de la Empresa
            ' ----------------------------------------------
            '   Campos:
            '       IdCSD                 Para el Paso 1.12
            ' ----------------------------------------------
            sMsg = "Error al verificar los Certificados de Sello Digital de la Empresa. Paso 1.12"
            ' EM_CSD may be absent, so Resume Next covers both the adapter and the Fill, as in
            ' step 1.05.
            sNomTabla = "EM_CSD"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCSD = 0)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.12
            ' ---------------------------------
            sNomCampo = "IdCSD"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' The table name is written out rather than taken from sNomTabla. CSD_Cer and
                ' CSD_Key are MEMO, the Jet long-text type, so they are not held to the
                ' 255-character limit of TEXT.
                sSQL = "CREATE TABLE EM_CSD " &
                        "( IdCSD COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                        "EM_RFC TEXT(15), " &
                        "CSD_Serie TEXT(20), " &
                        "CSD_Tipo TEXT(20), " &
                        "CSD_Inicio DATE, " &
                        "CSD_Fin DATE, " &
                        "CSD_UsoLlave TEXT(200), " &
                        "CSD_UsoExtLlave TEXT(200), " &
                        "CSD_CP_Corr TEXT(100), " &
                        "CSD_CP_Llave TEXT(50), " &
                        "CSD_CP_RFC TEXT(60), " &
                        "CSD_Cer MEMO, " &
                        "CSD_Key MEMO, " &
                        "CSD_Clave TEXT(50), " &
                        "CSD_Act LOGICAL" &
                       ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.12
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Verificar el archivo de los Tipos de Pólizas
            ' ----------------------------------------------
            '   Campos:
            '       TipoPoliza                          Para el Paso 1.13
            ' ----------------------------------------------
            sMsg = "Error al verificar los Tipos de Pólizas. Paso 1.13"
            sNomTabla = "Poliza_Tipos"
            ' TipoPoliza is a text column, so the filter value is a quoted literal; only the
            ' schema is used.
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (TipoPoliza = '-')"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.13
            ' ---------------------------------
            sNomCampo = "TipoPoliza"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' TipoPoliza TEXT(4) is the key that step 1.14 matches its codes against, and each
                ' code seeded there is three characters long, within that width.
                sSQL = "CREATE TABLE Poliza_Tipos " &
                    "( TipoPoliza TEXT(4) CONSTRAINT indiceprim PRIMARY KEY, Tipo TEXT(15) )"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.13
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Verificar el archivo de los Tipos de Pólizas
            ' ----------------------------------------------
            '   Campos:
            '       TipoPoliza                          Para el Paso 1.14
            ' ----------------------------------------------
            sMsg = "Error al verificar los Tipos de Pólizas. Paso 1.14"
            sNomTabla = "Poliza_Tipos"
            sSQL = "SELECT * FROM " & sNomTabla
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.14
            ' ---------------------------------
            If dstCnfg.Tables(sNomTabla).Rows.Count < 6 Then
                For iCont As Integer = 1 To 6
                    ' Codes and names are chosen by the same index, so lP = 6 pairs "INI" with
                    ' "Saldo Inicial"; both lists must keep the same order.
                    sNomCampo = Choose(iCont, "ING", "EGR", "DIA", "ORD", "EST", "INI")
                    sVer = Choose(iCont, "Ingreso", "Egreso", "Diario", "Orden", "Estadística", "Saldo Inicial")
                    '
                    Dim drwTS As DataRow = dstCnfg.Tables(sNomTabla).Rows.Find(sNomCampo)
                    If drwTS Is Nothing Then
                        sSQL = "INSERT INTO " & sNomTabla & "(TipoPoliza, Tipo)"
                        sSQL = sSQL & " VALUES ('" & sNomCampo & "', '" & sVer & "')"
                        cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                        cmdCnfg.ExecuteNonQuery()
                    End If
                Next iCont
            End If
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            Err.Clear()
            '
            dVerAct = 1.14
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Verificar el Catalogo de Subcuentas
            ' ----------------------------------------------
            '   Campos:
            '       IdCta                               Para el Paso 1.15
            ' ----------------------------------------------
            sMsg = "Error al verificar los Tipos de Pólizas. Paso 1.15"
            sNomTabla = "Catalogo_SubCuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.15
            ' ---------------------------------
            sNomCampo = "IdCta"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' IdCta is a plain LONG key, not COUNTER, so whoever inserts into
                ' Catalogo_SubCuentas must supply the IdCta value.
                sSQL = "CREATE TABLE Catalogo_SubCuentas " &
                    "( IdCta LONG CONSTRAINT indiceprim PRIMARY KEY, IdSubCuenta1 LONG, IdSubCuenta2 LONG, IdSubCuenta3 LONG, IdSubCuenta4 LONG, IdSubCuenta5 LONG )"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.15
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Verificar el archivo de los Tipos de Cuentas
            ' ----------------------------------------------
            '   Campos:
            '       IdTipoCta                               Para el Paso 1.16
            ' ----------------------------------------------
            sMsg = "Error al verificar los Tipos de Cuenta. Paso 1.16"
            sNomTabla = "TipoCuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdTipoCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.16
            ' ---------------------------------
            sNomCampo = "Naturaleza_Manejo"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Naturaleza_Manejo is added to TipoCuentas as INTEGER.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " INTEGER"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0"
                ' Every existing row is set to 0, so none keeps an empty value in the new column.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.16
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Verificar los campos del Catálogo de Cuentas
            ' ----------------------------------------------
            '	Campos:
            '       SubCtaDe                            Para el Paso 1.17
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.17"
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.17
            ' ---------------------------------
            sNomCampo = "SubCtaDe"
            ' SubCtaDe is read without Resume Next, so the update stops here if Catalogo_Cuentas
            ' lacks that column.
            iLen = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).MaxLength
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If iLen < 100 Then
                ' Example: SubCtaDe of TEXT(50) gives iLen 50, below 100, and is widened to
                ' TEXT(100).
                sSQL = "ALTER TABLE " & sNomTabla & " ALTER COLUMN SubCtaDe TEXT(100)"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.17
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Verificar la tabla de los Saldos de Cuentas
            ' ----------------------------------------------
            '	Campos:
            '       IdMov                               Para el Paso 1.18a
            ' ----------------------------------------------
            sMsg = "Error al verificar la tabla de los Saldos de Cuentas. Paso 1.18a"
            ' Catalogo_Saldo may be absent, so the adapter and Fill sit inside Resume Next.
            sNomTabla = "Catalogo_Saldo"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMov = 0)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            '       IdMov                               Para el Paso 1.18a
            sNomCampo = "IdMov"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' The table is created with Naturaleza_Manejo, SaldoInicial and SaldoFinal already
                ' in it, so on a new table the probe in step 1.18 finds them and adds nothing.
                ' SubCtaDe is TEXT(50) here, while the column of the same name in Catalogo_Cuentas
                ' is widened to 100 in step 1.17.
                sSQL = "CREATE TABLE Catalogo_Saldo " &
                    "( IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                    "IdCta LONG, " &
                    "SubCtaDe Text(50), " &
                    "Afectable LOGICAL, " &
                    "Periodo INTEGER, " &
                    "Saldo_Inicial DOUBLE, " &
                    "Debe DOUBLE, " &
                    "Haber DOUBLE, " &
                    "Saldo_Final DOUBLE, " &
                    "UltimaAct DATE, " &
                    "Naturaleza_Manejo LONG, " &
                    "SaldoInicial DOUBLE, " &
                    "SaldoFinal DOUBLE" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.18
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Verificar los Saldos de las Cuentas
            ' ----------------------------------------------
            '	Campos:
            '       Naturaleza_Manejo                           Para el Paso 1.18
            '       SaldoInicial                                Para el Paso 1.18
            '       SaldoFinal                                  Para el Paso 1.18
            ' ----------------------------------------------
            sMsg = "Error al verificar los Saldos de las Cuentas. Paso 1.18"
            sNomTabla = "Catalogo_Saldo"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMov = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '       Naturaleza_Manejo                           Para el Paso 1.18
            ' ---------------------------------
            sNomCampo = "Naturaleza_Manejo"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Naturaleza_Manejo is added here as INTEGER, but step 1.18a creates it as LONG,
                ' so its type depends on which step produced the column.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " INTEGER, " &
                    "SaldoInicial DOUBLE, " &
                    "SaldoFinal DOUBLE"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0, SaldoInicial = 0, SaldoFinal = 0"
                ' All three new columns are set to 0 in every row, so balance sums over them start
                ' from zero rather than from empty values.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.18
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Verificar los Saldos de las Cuentas y el Catálogo de Cuentas
            ' ----------------------------------------------
            '	Campos:
            '       Naturaleza_Manejo                           Para el Paso 1.19
            ' ----------------------------------------------
            sMsg = "Error al verificar los Saldos de las Cuentas. Paso 1.19"
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '       Naturaleza_Manejo                           Para el Paso 1.19
            ' ---------------------------------
            sNomCampo = "Naturaleza_Manejo"
            ' Reset because step 1.18 may have left sVer as "Naturaleza_Manejo", the same name
            ' probed here in another table. That leftover would match sNomCampo and hide a column
            ' that Catalogo_Cuentas lacks.
            sVer = ""
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Kept empty after the ALTER so the test further down still treats the column as
                ' just added.
                sVer = ""
                '
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " INTEGER"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            sMsg = "Error al verificar los Saldos de las Cuentas. Paso 1.19a"
            ' pfrCC_Naturaleza_Manejo runs when the database is older than 1.19 or when this step
            ' has just added the column. Example: dVersion 1.25 with the column present skips it,
            ' while dVersion 1.1 runs it even if the column exists. Its return value is not
            ' checked; only an error raised out of it reaches ErrTag.
            If dVersion < 1.19 Or sNomCampo <> sVer Then
                pfrCC_Naturaleza_Manejo()
            End If
            '
            dVerAct = 1.191
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar los registros al archivo de los Tipos de Pólizas
            ' ----------------------------------------------
            '   Campos:
            '       TipoPoliza                          Para el Paso 1.20
            ' ----------------------------------------------
            sMsg = "Error al verificar los Tipos de Pólizas. Paso 1.20"
            sNomTabla = "Poliza_Tipos"
            sSQL = "SELECT * FROM " & sNomTabla
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.20
            ' ---------------------------------
            If dstCnfg.Tables(sNomTabla).Rows.Count < 6 Then
                For lP As Integer = 1 To 6
                    sNomCampo = Choose(lP, "ING", "EGR", "DIA", "ORD", "EST", "INI")
                    sVer = Choose(lP, "Ingreso", "Egreso", "Diario", "Orden", "Estadística", "Saldo Inicial")
                    '
                    Dim drwTS As DataRow = dstCnfg.Tables(sNomTabla).Rows.Find(sNomCampo)
                    If drwTS Is Nothing Then
                        sSQL = "INSERT INTO " & sNomTabla & "(TipoPoliza, Tipo)"
                        sSQL = sSQL & " VALUES ('" & sNomCampo & "', '" & sVer & "')"
                        cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                        cmdCnfg.ExecuteNonQuery()
                    End If
                Next lP
            End If
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            Err.Clear()
            '
            dVerAct = 1.2
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el archivo de los datos de la Póliza
            ' ----------------------------------------------
            '   Campos:
            '       Exportar                                Para el Paso 1.21
            ' ----------------------------------------------
            sMsg = "Error al verificar los de datos de la Póliza. Paso 1.21"
            ' Poliza is probed three times (1.21, 1.22, 1.24), each time for a different column. A
            ' missing Poliza table stops the update at this Fill.
            sNomTabla = "Poliza"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdPoliza = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.21
            ' ---------------------------------
            sNomCampo = "Exportar"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' -------------------------------
                ' Actualizar en los datos de la Póliza
                ' -------------------------------
                '   Campos:
                '       Exportar ...
                ' -------------------------------
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " LOGICAL"
                ' Added with no UPDATE after it; Yes/No columns in Jet take False in existing
                ' rows, as noted at step 1.01.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.21
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el archivo de los datos de la Póliza
            ' ----------------------------------------------
            '   Campos:
            '       NumUnIdenPol                            Para el Paso 1.22
            ' ----------------------------------------------
            sMsg = "Error al verificar los de datos de la Póliza. Paso 1.22"
            sNomTabla = "Poliza"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdPoliza = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.22
            ' ---------------------------------
            sNomCampo = "NumUnIdenPol"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' -------------------------------
                ' Actualizar en los datos de la Póliza
                ' -------------------------------
                '   Campos:
                '       NumUnIdenPol ...
                ' -------------------------------
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " TEXT(50)"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = '-'"
                ' NumUnIdenPol is set to "-" in every row rather than left empty, so existing
                ' polizas get a placeholder value.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.22
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Modificar los campos del Complemento de la Póliza
            ' ----------------------------------------------
            '	Campos:
            '       IdMov                               Para el Paso 1.23
            ' ----------------------------------------------
            sMsg = "Error al verificar los Complementos de Pólizas. Paso 1.23"
            sNomTabla = "Poliza_Complemento_Pago"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMov = 0)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '       IdMov                               Para el Paso 1.23
            ' ---------------------------------
            sNomCampo = "IdMov"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Moneda is TEXT(3) and MetodoPago TEXT(2) here. BanEmisNal and BancoDestNal are
                ' TEXT(3), the same width as SAT_Bancos.Clave created in step 1.30.
                sSQL = "CREATE TABLE Poliza_Complemento_Pago " &
                    "( IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                    "IdPoliza LONG, " &
                    "TipoCompl TEXT(2), " &
                    "MetodoPago TEXT(2), " &
                    "NumDoc TEXT(36), " &
                    "RFC TEXT(30), " &
                    "Benef TEXT(250), " &
                    "Fecha DATE, " &
                    "MontoTotal DOUBLE, " &
                    "Moneda TEXT(3), " &
                    "TipCamb Double, " &
                    "BanEmisNal TEXT(3), " &
                    "BanEmisExt TEXT(150), " &
                    "CtaOri TEXT(50), " &
                    "BancoDestNal TEXT(3), " &
                    "BancoDestExt TEXT(150), " &
                    "CtaDest TEXT(50)" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.23
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el archivo de los datos de la Póliza
            ' ----------------------------------------------
            '   Campos:
            '       IdPol_RefIE                             Para el Paso 1.24
            ' ----------------------------------------------
            sMsg = "Error al verificar los de datos de la Póliza. Paso 1.24"
            sNomTabla = "Poliza"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdPoliza = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.24
            ' ---------------------------------
            sNomCampo = "IdPol_RefIE"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' -------------------------------
                ' Actualizar los datos de las Pólizas actuales: a la Póliza actual
                ' -------------------------------
                '   Campos:
                '       IdPol_RefIE ...
                ' -------------------------------
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " LONG"
                ' IdPol_RefIE is a LONG set to 0 in every row, so comparisons and joins on it
                ' never meet an empty value in rows that existed before the step.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.24
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar los Movimientos de la Póliza
            ' ----------------------------------------------
            '	Campos:
            '       IdMovCFDI                               Para el Paso 1.25
            ' ----------------------------------------------
            sMsg = "Error al verificar los de Movimientos de la Póliza. Paso 1.25"
            sNomTabla = "Poliza_Movimiento"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovPoliza = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '       IdMovCFDI                               Para el Paso 1.25
            ' ---------------------------------
            sNomCampo = "IdMovCFDI"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' -------------------------------
                ' Actualizar los datos de las Pólizas actuales: a la Póliza actual
                ' -------------------------------
                '   Campos:
                '       IdMovCFDI ...
                ' -------------------------------
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " LONG"
                ' IdMovCFDI is added to the movements as LONG.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0"
                ' The 0 written here is the value that step 1.251 treats as "no CFDI assigned
                ' yet".
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.25
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            '   Paso 1.25.1
            '       Este paso se incluye para corregir el IdMovCFDI de los registros en el Movimiento de Póliza, que no fueron asignados en la fecha inmediata
            sMsg = "Error al verificar los de Movimientos de la Póliza. Paso 1.251"
            ' Runs on every pass through this group, not only when the column was added, and
            ' relies on sNomTabla and sNomCampo still holding Poliza_Movimiento and IdMovCFDI from
            ' step 1.25. It turns Null into 0, so the queries below meet a single value for
            ' unassigned rows.
            sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0 WHERE (" & sNomTabla & ".IdMovCFDI Is Null OR " & sNomTabla & ".IdMovCFDI = 0)"
            cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
            cmdCnfg.ExecuteNonQuery()
            '
            sSQL = "SELECT Poliza_Movimiento.IdMovPoliza, Poliza_Movimiento.IdPoliza, Poliza_Movimiento.IdCta, Poliza_CFDI.UUID_CFDI, Poliza_CFDI.IdMovCFDI"
            ' Each unassigned movement is paired with the Poliza_CFDI row that has the same
            ' IdPoliza and whose UUID_CFDI equals the movement's Concepto. The IdMovCFDI in the
            ' result is the Poliza_CFDI one, which is the value copied below.
            sSQL = sSQL & " FROM Poliza_Movimiento INNER JOIN Poliza_CFDI ON (Poliza_CFDI.IdPoliza = Poliza_Movimiento.IdPoliza) AND (Poliza_Movimiento.Concepto = Poliza_CFDI.UUID_CFDI)"
            sSQL = sSQL & " WHERE (" & sNomTabla & ".IdMovCFDI Is Null OR " & sNomTabla & ".IdMovCFDI = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            ' The join result is filled under the name Poliza_Movimiento, into the DataTable that
            ' earlier probes of that table already built in dstCnfg.
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' With no matches nothing is written and the step only leaves the Null-to-0 update
            ' behind.
            If dstCnfg.Tables(sNomTabla).Rows.Count > 0 Then
                ' A second adapter and DataSet load the complete unassigned rows with their key.
                ' The join has no single base table for a CommandBuilder to write to, so the
                ' update goes through this one.
                Dim adpPM As New OleDbDataAdapter
                Dim dstPM As New DataSet
                Dim drwPM As DataRow
                '
                sSQL = "SELECT * FROM " & sNomTabla & " WHERE (" & sNomTabla & ".IdMovCFDI Is Null OR " & sNomTabla & ".IdMovCFDI = 0)"
                ' Same WHERE as the join, so each movement that can be matched is present here as
                ' well.
                adpPM = New OleDbDataAdapter(sSQL, cnnEMA)
                adpPM.MissingSchemaAction = MissingSchemaAction.AddWithKey
                adpPM.Fill(dstPM, sNomTabla)
                '
                For Each drwCnfg In dstCnfg.Tables(sNomTabla).Rows
                    ' Find looks up the movement by IdMovPoliza in the second table. A join row
                    ' whose movement is not there is skipped. When a movement matches more than
                    ' one CFDI row, only one IdMovCFDI ends up stored for it.
                    drwPM = dstPM.Tables(sNomTabla).Rows.Find(drwCnfg.Item("IdMovPoliza"))
                    If Not drwPM Is Nothing Then
                        ' A builder is attached to adpPM on each pass so that Update has an UPDATE
                        ' command for the edited row.
                        Dim cmbPM As New OleDbCommandBuilder(adpPM)
                        drwPM.BeginEdit()
                        '
                        drwPM.Item("IdMovCFDI") = drwCnfg.Item("IdMovCFDI")
                        '
                        drwPM.EndEdit()
                        ' Update writes the single changed row at once, and AcceptChanges marks it
                        ' unchanged so the next Update does not send it again.
                        adpPM.Update(dstPM, sNomTabla)
                        dstPM.AcceptChanges()
                    End If
                Next drwCnfg
            End If
            '
            dVerAct = 1.251
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Modificar los campos del Complemento de la Póliza
            ' ----------------------------------------------
            '	Campos:
            '       IdMov                               Para el Paso 1.26
            ' ----------------------------------------------
            sMsg = "Error al verificar los Complementos de Pólizas. Paso 1.26"
            ' Poliza_Complemento_Fact may be absent, so Resume Next covers the adapter and the
            ' Fill.
            sNomTabla = "Poliza_Complemento_Fact"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMov = 0)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '       IdMov                               Para el Paso 1.26
            ' ---------------------------------
            sNomCampo = "IdMov"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Same shape as Poliza_Complemento_Pago from step 1.23, without the bank and
                ' account columns and with Serie TEXT(10).
                sSQL = "CREATE TABLE Poliza_Complemento_Fact " &
                    "( IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                    "IdPoliza LONG, " &
                    "TipoCompl TEXT(2), " &
                    "Serie TEXT(10), " &
                    "NumDoc TEXT(36), " &
                    "RFC TEXT(30), " &
                    "Benef TEXT(250), " &
                    "Fecha DATE, " &
                    "MontoTotal DOUBLE, " &
                    "Moneda TEXT(3), " &
                    "TipCamb Double" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.26
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar los Movimientos de la Póliza
            ' ----------------------------------------------
            '	Campos:
            '       IdMovComplFA                            Para el Paso 1.27
            '       IdMovComplPA                            Para el Paso 1.27
            ' ----------------------------------------------
            sMsg = "Error al verificar los de Movimientos de la Póliza. Paso 1.27"
            sNomTabla = "Poliza_Movimiento"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovPoliza = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '       IdMovComplFA                            Para el Paso 1.27
            ' ---------------------------------
            sNomCampo = "IdMovComplFA"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' -------------------------------
                ' Actualizar los datos de las Pólizas actuales: a la Póliza actual
                ' -------------------------------
                '   Campos:
                '       IdMovComplFA                            Para el Paso 1.27
                ' -------------------------------
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " LONG, " &
                            "IdMovComplPA LONG"
                ' IdMovComplFA and IdMovComplPA are added together and then both set to 0. Only
                ' IdMovComplFA is probed, so a table holding it is assumed to hold IdMovComplPA
                ' too.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0, IdMovComplPA = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.27
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de Cuentas
            ' ----------------------------------------------
            '	Campos:
            '       IdCtaAsoc                               Para el Paso 1.28
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.28"
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '       IdCtaAsoc                               Para el Paso 1.28
            ' ---------------------------------
            sNomCampo = "IdCtaAsoc"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' IdCtaAsoc is a LONG column, set to 0 in every row straight after it is created.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " LONG"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.28
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar los Datos del Catalogo de Cuentas
            ' ----------------------------------------------
            '	Campos:
            '       RFC                  Para el Paso 1.29
            ' ----------------------------------------------
            sMsg = "Error al verificar los datos del Catálogo de Cuentas. Paso 1.29"
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '       RFC                  Para el Paso 1.29
            ' ---------------------------------
            sNomCampo = "RFC"
            ' Step 1.06 creates RFC as TEXT(30). This check is for databases where the column came
            ' from somewhere else with a shorter width.
            iLen = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).MaxLength
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            If iLen < 30 Then
                ' Example: RFC at TEXT(15) gives iLen 15 and is widened to TEXT(30); a column
                ' already at 30 is skipped.
                sSQL = "ALTER TABLE " & sNomTabla & " ALTER COLUMN RFC TEXT(30)"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.29
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

        End If
        '
        If dVersion < 1.6 Then

            ' ----------------------------------------------
            ' Actualizar el archivo del Catalogo de bancos
            ' ----------------------------------------------
            sMsg = "Error al verificar el catálogo de Bancos del SAT. Paso 1.30"
            ' Second group, for databases recorded below 1.6. The groups do not exclude each
            ' other: a database at 1.1 runs this group right after the first.
            sNomTabla = "SAT_Bancos"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (Clave = '-')"
            ' SAT_Bancos may be absent, so the adapter and Fill sit inside Resume Next.
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.30
            ' ---------------------------------
            sNomCampo = "Clave"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' After CREATE TABLE, sSQL is set to the load marker, so a new table is always
                ' filled from the external file below.
                sSQL = "CREATE TABLE SAT_Bancos " &
                        "(Clave TEXT(3) CONSTRAINT indiceprim PRIMARY KEY, NomCorto TEXT(50), Nombre TEXT(150))"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "SAT_Bancos_Cargar"
            Else
                ' With the table present, its rows are kept only when pfrEM_Config("SAT_Bancos")
                ' returns "v1.00". Any other value deletes every row and asks for a reload, so
                ' changing the expected text here forces a full reload on the next update.
                sSQL = pfrEM_Config("SAT_Bancos")
                If sSQL <> "v1.00" Then
                    ' DELETE * is Jet syntax. It empties the table so that the load below, which
                    ' inserts without looking for existing keys, starts from an empty table.
                    sSQL = "DELETE * FROM SAT_Bancos"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                    '
                    sSQL = "SAT_Bancos_Cargar"
                End If
            End If
            Err.Clear()
            '
            dVerAct = 1.3
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()
            '
            If sSQL = "SAT_Bancos_Cargar" Then
                ' Reached only when one of the two branches above set the marker, and in both of
                ' them the database table is empty at this point, whether just created or just
                ' cleared.
                sMsg = "Error al verificar el catálogo de Bancos del SAT. Paso 1.31"
                ' The path is AP_Ubicacion followed directly by "Lib\", so AP_Ubicacion has to end
                ' with a path separator for the path to be valid.
                sNomCampo = AP_Ubicacion & "Lib\CE_CC.md_"
                ' An absent file only shows a message. Execution goes on to Open, which then fails
                ' and sends control to ErrTag with sMsg naming step 1.31.
                If Not My.Computer.FileSystem.FileExists(sNomCampo) Then
                    MsgBox("No se puede localizar el archivo de los Catálogos de Bancos del SAT" & vbNewLine & sNomCampo, vbOKOnly + vbCritical, "Catálogos del SAT")
                End If
                '
                sSQL = "Provider=Microsoft.Jet.OLEDB.4.0;"
                sSQL = sSQL & "Data Source=" & sNomCampo & ";"
                sSQL = sSQL & "Persist Security Info=False;"
                sSQL = sSQL & "Jet OLEDB:System database=System.MDW;"
                sSQL = sSQL & "Jet OLEDB:Database Password=<CATALOG_DB_PASSWORD>"
                ' A new connection object replaces the one made at declaration; it is closed and
                ' released at the end of the load.
                cnxCnfg = New OleDbConnection
                cnxCnfg.ConnectionString = sSQL
                ' From here until the connection is closed below, an error sends control to
                ' ErrTag, where the handler's Is Nothing test finds the connection still set and
                ' closes it.
                cnxCnfg.Open()
                '
                sMsg = "Error al verificar el catálogo de Bancos del SAT. Paso 1.31a"
                sSQL = "SELECT * FROM SAT_Bancos_01"
                adpExt = New OleDbDataAdapter(sSQL, cnxCnfg)
                adpExt.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ' A new DataSet for each source table keeps source rows apart from dstCnfg.
                dstExt = New DataSet
                adpExt.Fill(dstExt, "SAT_Bancos_01")
                '
                sMsg = "Error al verificar el catálogo de Bancos del SAT. Paso 1.31b"
                sSQL = "SELECT * FROM SAT_Bancos"
                adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
                adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ' SAT_Bancos is filled into dstCnfg so that NewRow has the table's columns and
                ' adpCnfg has the SELECT from which the builder derives its INSERT.
                adpCnfg.Fill(dstCnfg, "SAT_Bancos")
                '
                sMsg = "Error al verificar el catálogo de Bancos del SAT. Paso 1.31c"
                ' Rows are copied one at a time: each new row is added, written with Update and
                ' accepted before the next one. A failure midway leaves the rows already written
                ' in the database.
                For Each drwExt In dstExt.Tables("SAT_Bancos_01").Rows
                    ' A new OleDbCommandBuilder is attached to adpCnfg on each pass; without one,
                    ' Update would have no INSERT command for the added row.
                    Dim cmdExt As New OleDbCommandBuilder(adpCnfg)
                    '
                    drwCnfg = dstCnfg.Tables("SAT_Bancos").NewRow
                    drwCnfg.BeginEdit()
                    '
                    drwCnfg.Item("Clave") = drwExt.Item("Clave")
                    drwCnfg.Item("NomCorto") = drwExt.Item("NomCorto")
                    drwCnfg.Item("Nombre") = drwExt.Item("Nombre")
                    '
                    drwCnfg.EndEdit()
                    ' sNomTabla is still "SAT_Bancos" here, the same table as in the NewRow call
                    ' above.
                    dstCnfg.Tables(sNomTabla).Rows.Add(drwCnfg)
                    ' AcceptChanges after each Update stops the next Update from sending the same
                    ' row again.
                    adpCnfg.Update(dstCnfg, "SAT_Bancos")
                    dstCnfg.AcceptChanges()
                Next drwExt
                '
                pfrEM_Config_Guardar("SAT_Bancos", "v1.00")
                '
                dstExt.Dispose()
                ' pfrEM_Config_Guardar("SAT_Bancos", "v1.00") is called only after the last row is
                ' written. A load cut short by an error does not reach it, and unless the value
                ' read at step 1.30 is already "v1.00", the next run clears the table and loads it
                ' again.
                adpExt.Dispose()
                ' After this the connection is closed and set to Nothing, so the handler's Is
                ' Nothing test skips it if a later step fails.
                cnxCnfg.Close()
                cnxCnfg.Dispose()
                drwExt = Nothing
                dstExt = Nothing
                adpExt = Nothing
                cnxCnfg = Nothing
            End If
            '
            sMsg = "Error al verificar el catálogo de Monedas del SAT. Paso 1.32"
            ' Same create-or-reload pattern as SAT_Bancos, keyed on Codigo and on the marker name
            ' "SAT_Moneda", with SAT_Moneda_01 read from the same external file.
            sNomTabla = "SAT_Moneda"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (Codigo = '-')"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.32
            ' ---------------------------------
            sNomCampo = "Codigo"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Codigo TEXT(3) is the primary key; the copy below does not check for duplicates,
                ' which relies on the table being empty when the load starts.
                sSQL = "CREATE TABLE SAT_Moneda " &
                        "(Codigo TEXT(3) CONSTRAINT indiceprim PRIMARY KEY, Moneda TEXT(100))"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "SAT_Moneda_Cargar"
            Else
                ' The stored value for "SAT_Moneda" must be exactly "v1.00" for the existing rows
                ' to be kept.
                sSQL = pfrEM_Config("SAT_Moneda")
                If sSQL <> "v1.00" Then
                    sSQL = "DELETE * FROM SAT_Moneda"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                    '
                    sSQL = "SAT_Moneda_Cargar"
                End If
            End If
            Err.Clear()
            '
            dVerAct = 1.32
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()
            '
            If sSQL = "SAT_Moneda_Cargar" Then
                sMsg = "Error al verificar el catálogo de Bancos del SAT. Paso 1.33"
                sNomCampo = AP_Ubicacion & "Lib\CE_CC.md_"
                ' Same external file as the bank load; each load opens its own connection and
                ' closes it when done.
                If Not My.Computer.FileSystem.FileExists(sNomCampo) Then
                    MsgBox("No se puede localizar el archivo de los Catálogos de Moneda del SAT" & vbNewLine & sSQL, vbOKOnly + vbCritical, "Catálogos del SAT")
                End If
                '
                sSQL = "Provider=Microsoft.Jet.OLEDB.4.0;"
                sSQL = sSQL & "Data Source=" & sNomCampo & ";"
                sSQL = sSQL & "Persist Security Info=False;"
                sSQL = sSQL & "Jet OLEDB:System database=System.MDW;"
                sSQL = sSQL & "Jet OLEDB:Database Password=<CATALOG_DB_PASSWORD>"
                cnxCnfg = New OleDbConnection
                cnxCnfg.ConnectionString = sSQL
                ' A failed Open goes to ErrTag with sMsg set to step 1.33.
                cnxCnfg.Open()
                '
                sMsg = "Error al verificar el catálogo de Moneda del SAT. Paso 1.33a"
                sSQL = "SELECT * FROM SAT_Moneda_01"
                adpExt = New OleDbDataAdapter(sSQL, cnxCnfg)
                adpExt.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dstExt = New DataSet
                adpExt.Fill(dstExt, "SAT_Moneda_01")
                '
                sMsg = "Error al verificar el catálogo de Moneda del SAT. Paso 1.33b"
                sSQL = "SELECT * FROM SAT_Moneda"
                adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
                adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
                adpCnfg.Fill(dstCnfg, "SAT_Moneda")
                '
                sMsg = "Error al verificar el catálogo de Moneda del SAT. Paso 1.33c"
                ' Each currency row is added, written and accepted before the next, as in the bank
                ' load.
                For Each drwExt In dstExt.Tables("SAT_Moneda_01").Rows
                    Dim cmdExt As New OleDbCommandBuilder(adpCnfg)
                    '
                    drwCnfg = dstCnfg.Tables("SAT_Moneda").NewRow
                    drwCnfg.BeginEdit()
                    '
                    drwCnfg.Item("Codigo") = drwExt.Item("Codigo")
                    drwCnfg.Item("Moneda") = drwExt.Item("Moneda")
                    '
                    drwCnfg.EndEdit()
                    dstCnfg.Tables(sNomTabla).Rows.Add(drwCnfg)
                    adpCnfg.Update(dstCnfg, "SAT_Moneda")
                    dstCnfg.AcceptChanges()
                Next drwExt
                '
                pfrEM_Config_Guardar("SAT_Moneda", "v1.00")
                '
                dstExt.Dispose()
                adpExt.Dispose()
                cnxCnfg.Close()
                cnxCnfg.Dispose()
                drwExt = Nothing
                dstExt = Nothing
                adpExt = Nothing
                cnxCnfg = Nothing
            End If

            ' ----------------------------------------------
            ' Actualizar el archivo del Catalogo de cuentas
            ' ----------------------------------------------
            '   Campos:
            '       BancoClave                          Para el Paso 1.34
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.34"
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.34
            ' ---------------------------------
            sNomCampo = "BancoClave"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' BancoClave is TEXT(3), the width of SAT_Bancos.Clave, and is set to "-" in every
                ' row as a placeholder until a bank is assigned.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " TEXT(3)"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = '-'"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.34
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el archivo del Catalogo de cuentas
            ' ----------------------------------------------
            '   Campos:
            '       DatosAdd1                          Para el Paso 1.35
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.35"
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.35
            ' ---------------------------------
            sNomCampo = "DatosAdd1"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' DatosAdd1 is TEXT(50) and, like BancoClave, starts as "-" in every row.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " TEXT(50)"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = '-'"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.35
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el archivo del Catalogo de Metodos de Pago del SAT
            ' ----------------------------------------------
            sMsg = "Error al verificar el catálogo de Métodos de Pago del SAT. Paso 1.36"
            ' Same create-or-reload pattern for payment methods, keyed on Clave TEXT(3).
            sNomTabla = "SAT_MetodoPago"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (Clave = '-')"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.36
            ' ---------------------------------
            sNomCampo = "Clave"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                sSQL = "CREATE TABLE SAT_MetodoPago " &
                        "(Clave TEXT(3) CONSTRAINT indiceprim PRIMARY KEY, Concepto TEXT(50))"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "SAT_MetodoPago_Cargar"
            Else
                ' The marker key is "SAT_MPago", which is not the table name. The same key is
                ' passed to pfrEM_Config_Guardar after the load, and any new catalog needs one key
                ' used in both calls.
                sSQL = pfrEM_Config("SAT_MPago")
                If sSQL <> "v1.00" Then
                    sSQL = "DELETE * FROM SAT_MetodoPago"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                    '
                    sSQL = "SAT_MetodoPago_Cargar"
                End If
            End If
            Err.Clear()
            '
            If sSQL = "SAT_MetodoPago_Cargar" Then
                ' No dVerAct change comes between the check and the load here, so the status text
                ' keeps showing 1.35 until the load ends.
                sMsg = "Error al verificar el catálogo de Métodos de Pago del SAT. Paso 1.36"
                sNomCampo = AP_Ubicacion & "Lib\CE_CC.md_"
                If Not My.Computer.FileSystem.FileExists(sNomCampo) Then
                    MsgBox("No se puede localizar el archivo de los Catálogos de Métodos de Pago del SAT" & vbNewLine & sSQL, vbOKOnly + vbCritical, "Catálogos del SAT")
                End If
                '
                sSQL = "Provider=Microsoft.Jet.OLEDB.4.0;"
                sSQL = sSQL & "Data Source=" & sNomCampo & ";"
                sSQL = sSQL & "Persist Security Info=False;"
                sSQL = sSQL & "Jet OLEDB:System database=System.MDW;"
                sSQL = sSQL & "Jet OLEDB:Database Password=<CATALOG_DB_PASSWORD>"
                cnxCnfg = New OleDbConnection
                cnxCnfg.ConnectionString = sSQL
                cnxCnfg.Open()
                '
                sMsg = "Error al verificar el catálogo de Métodos de Pago del SAT. Paso 1.36a"
                sSQL = "SELECT * FROM SAT_MetodoPago_01"
                adpExt = New OleDbDataAdapter(sSQL, cnxCnfg)
                adpExt.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dstExt = New DataSet
                adpExt.Fill(dstExt, "SAT_MetodoPago_01")
                '
                sMsg = "Error al verificar el catálogo de Métodos de Pago del SAT. Paso 1.36b"
                sSQL = "SELECT * FROM SAT_MetodoPago"
                adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
                adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
                ' Filled into dstCnfg for the schema and for the builder's INSERT, as in the bank
                ' and currency loads.
                adpCnfg.Fill(dstCnfg, "SAT_MetodoPago")
                '
                sMsg = "Error al verificar el catálogo de Métodos de Pago del SAT. Paso 1.36c"
                For Each drwExt In dstExt.Tables("SAT_MetodoPago_01").Rows
                    Dim cmdExt As New OleDbCommandBuilder(adpCnfg)
                    '
                    drwCnfg = dstCnfg.Tables("SAT_MetodoPago").NewRow
                    drwCnfg.BeginEdit()
                    '
                    drwCnfg.Item("Clave") = drwExt.Item("Clave")
                    drwCnfg.Item("Concepto") = drwExt.Item("Concepto")
                    '
                    drwCnfg.EndEdit()
                    dstCnfg.Tables(sNomTabla).Rows.Add(drwCnfg)
                    adpCnfg.Update(dstCnfg, "SAT_MetodoPago")
                    dstCnfg.AcceptChanges()
                Next drwExt
                '
                pfrEM_Config_Guardar("SAT_MPago", "v1.00")
                '
                dstExt.Dispose()
                adpExt.Dispose()
                cnxCnfg.Close()
                cnxCnfg.Dispose()
                drwExt = Nothing
                dstExt = Nothing
                adpExt = Nothing
                cnxCnfg = Nothing
            End If
            '
            dVerAct = 1.36
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de IVA Tipo de Proveedores del SAT
            ' ----------------------------------------------
            sMsg = "Error al verificar el catálogo de IVA Tipo de Proveedores del SAT. Paso 1.37"
            ' The provider-type catalog is created or reset the same way, but its rows are written
            ' out in the code instead of read from the external file.
            sNomTabla = "SAT_IVA_PV_Tipos"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdTipoProv = '-')"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.37
            ' ---------------------------------
            sNomCampo = "IdTipoProv"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                sSQL = "CREATE TABLE SAT_IVA_PV_Tipos " &
                        "(IdTipoProv TEXT(2) CONSTRAINT indiceprim PRIMARY KEY, Nombre TEXT(50), Clave TEXT(2))"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "SAT_IVA_PV_Tipos_Cargar"
            Else
                ' A value other than "v1.00" for "SAT_IVA_TP" clears the table and asks for the
                ' reload.
                sSQL = pfrEM_Config("SAT_IVA_TP")
                If sSQL <> "v1.00" Then
                    sSQL = "DELETE * FROM SAT_IVA_PV_Tipos"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                    '
                    sSQL = "SAT_IVA_PV_Tipos_Cargar"
                End If
            End If
            Err.Clear()
            '
            If sSQL = "SAT_IVA_PV_Tipos_Cargar" Then
                ' The table is empty in the database when this runs, since the marker is set only
                ' right after CREATE TABLE or DELETE.
                sMsg = "Error al verificar el catálogo de IVA Tipo de Proveedores del SAT. Paso 1.37a"
                sSQL = "SELECT * FROM SAT_IVA_PV_Tipos"
                adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
                adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
                adpCnfg.Fill(dstCnfg, sNomTabla)
                '
                For lP As Integer = 1 To 5
                    ' The message ends with the loop index, so an error names the row that failed,
                    ' such as "1.37a3" for lP = 3.
                    sMsg = "Error al verificar el catálogo de IVA Tipo de Proveedores del SAT. Paso 1.37a" & lP
                    ' sSQL is reused as the key code. The three Choose lists are aligned by lP;
                    ' for example lP = 4 gives IdTipoProv "PN", Nombre "Proveedor Nacional" and
                    ' Clave "04".
                    sSQL = Choose(lP, "AC", "PE", "PG", "PN", "RT")
                    '
                    drwCnfg = dstCnfg.Tables("SAT_IVA_PV_Tipos").Rows.Find(sSQL)
                    If drwCnfg Is Nothing Then
                        Dim cmbTmp As New OleDbCommandBuilder(adpCnfg)
                        drwCnfg = dstCnfg.Tables("SAT_IVA_PV_Tipos").NewRow
                        drwCnfg.BeginEdit()
                        '
                        drwCnfg.Item("IdTipoProv") = sSQL
                        drwCnfg.Item("Nombre") = Choose(lP, "Accionistas, Socios o Integrantes", "Proveedor Extranjero", "Proveedor global", "Proveedor Nacional", "Retenciones (excepto proveedores)")
                        ' Clave is TEXT(2), and every value here has two characters.
                        drwCnfg.Item("Clave") = Choose(lP, "07", "05", "15", "04", "11")
                        '
                        drwCnfg.EndEdit()
                        dstCnfg.Tables(sNomTabla).Rows.Add(drwCnfg)
                        adpCnfg.Update(dstCnfg, "SAT_IVA_PV_Tipos")
                        dstCnfg.AcceptChanges()
                    End If
                Next lP
                '
                pfrEM_Config_Guardar("SAT_IVA_TP", "v1.00")
            End If
            '
            dVerAct = 1.37
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de IVA Tipo de Operaciones del SAT
            ' ----------------------------------------------
            sMsg = "Error al verificar el catálogo de IVA Tipo de Operaciones del SAT. Paso 1.38"
            ' Operation types are created or reset in the same way as the provider types, using
            ' the marker "SAT_IVA_TO".
            sNomTabla = "SAT_IVA_TiposOp"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdTipoOp = '-')"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.38
            ' ---------------------------------
            sNomCampo = "IdTipoOp"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' IdTipoOp TEXT(4) fits every code seeded below; the longest codes, such as "Bint"
                ' or "UtRC", are four characters.
                sSQL = "CREATE TABLE SAT_IVA_TiposOp " &
                        "(IdTipoOp TEXT(4) CONSTRAINT indiceprim PRIMARY KEY, Operacion TEXT(60), Clave TEXT(2))"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "SAT_IVA_TiposOp_Cargar"
            Else
                sSQL = pfrEM_Config("SAT_IVA_TO")
                If sSQL <> "v1.00" Then
                    sSQL = "DELETE * FROM SAT_IVA_TiposOp"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                    '
                    sSQL = "SAT_IVA_TiposOp_Cargar"
                End If
            End If
            Err.Clear()
            '
            If sSQL = "SAT_IVA_TiposOp_Cargar" Then
                ' The table in the database is empty whenever this load runs, since the marker is
                ' set only after CREATE TABLE or DELETE, so all 13 rows are inserted.
                sMsg = "Error al verificar el catálogo de IVA Tipo de Operaciones del SAT. Paso 1.38a"
                sSQL = "SELECT * FROM SAT_IVA_TiposOp"
                adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
                adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
                adpCnfg.Fill(dstCnfg, sNomTabla)
                '
                For lP As Integer = 1 To 13
                    ' The message ends with lP, so a failure names the row being written.
                    sMsg = "Error al verificar el catálogo de IVA Tipo de Operaciones del SAT. Paso 1.38a" & lP
                    Dim sIdOp As String = ""
                    Dim sOper As String = ""
                    Dim sClave As String = ""
                    '
                    Select Case lP
                        ' Each case sets the key, the operation text and the two-digit Clave
                        ' together. Operacion is TEXT(60); the longest text, at case 11, has 56
                        ' characters.
                        Case 1
                            sIdOp = "Arr"
                            sOper = "Arrendamiento  de Inmuebles"
                            sClave = "06"
                        Case 2
                            sIdOp = "Bint"
                            sOper = "Adquisición de otros bienes intangibles"
                            sClave = "29"
                        Case 3
                            sIdOp = "DCFN"
                            sOper = "Dividendos provenientes de CUFIN"
                            sClave = "13"
                        Case 4
                            sIdOp = "DCFR"
                            sOper = "Dividendos provenientes de CUFINRE"
                            sClave = "17"
                        Case 5
                            sIdOp = "DnCF"
                            sOper = "Dividendos no provenientes de CUFIN"
                            sClave = "14"
                        Case 6
                            sIdOp = "IEPS"
                            sOper = "IEPS retenido a contribuyentes"
                            sClave = "86"
                        Case 7
                            sIdOp = "Int"
                            sOper = "Intereses"
                            sClave = "11"
                        Case 8
                            sIdOp = "Otr"
                            sOper = "Otros"
                            sClave = "85"
                        Case 9
                            sIdOp = "Prem"
                            sOper = "Premios"
                            sClave = "19"
                        Case 10
                            sIdOp = "PSP"
                            sOper = "Prestación de Servicios Profesionales"
                            sClave = "03"
                        Case 11
                            sIdOp = "ReDL"
                            sOper = "Remanente distribuido por personas morales no lucrativas"
                            sClave = "18"
                        Case 12
                            sIdOp = "UtLq"
                            sOper = "Utilidades por liquidación de la persona moral"
                            sClave = "16"
                        Case 13
                            sIdOp = "UtRC"
                            sOper = "Utilidades por reembolso o reducción de capital"
                            sClave = "15"
                    End Select
                    '
                    drwCnfg = dstCnfg.Tables("SAT_IVA_TiposOp").Rows.Find(sSQL)
                    ' A new row is built and written only when the lookup finds no existing row.
                    If drwCnfg Is Nothing Then
                        Dim cmbTmp As New OleDbCommandBuilder(adpCnfg)
                        drwCnfg = dstCnfg.Tables("SAT_IVA_TiposOp").NewRow
                        drwCnfg.BeginEdit()
                        '
                        drwCnfg.Item("IdTipoOp") = sIdOp
                        ' Written through the CommandBuilder's parameters, so accents and other
                        ' characters in the text need no escaping.
                        drwCnfg.Item("Operacion") = sOper
                        drwCnfg.Item("Clave") = sClave
                        '
                        drwCnfg.EndEdit()
                        dstCnfg.Tables(sNomTabla).Rows.Add(drwCnfg)
                        adpCnfg.Update(dstCnfg, "SAT_IVA_TiposOp")
                        dstCnfg.AcceptChanges()
                    End If
                Next lP
                '
                pfrEM_Config_Guardar("SAT_IVA_TO", "v1.00")
            End If
            '
            dVerAct = 1.38
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de IVA Tipo de Operaciones con Proveedores del SAT
            ' ----------------------------------------------
            sMsg = "Error al verificar el catálogo de IVA Tipo de Operaciones con Proveedores del SAT. Paso 1.39"
            ' The provider/operation pairing table is created or reset the same way, using the
            ' marker "SAT_IVA_PO".
            sNomTabla = "SAT_IVA_PV_TipoOp"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMov = 0)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.39
            ' ---------------------------------
            sNomCampo = "IdMov"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' IdMov is a plain INTEGER key, not COUNTER, so the loop index lP itself is stored
                ' as the key of each pairing.
                sSQL = "CREATE TABLE SAT_IVA_PV_TipoOp " &
                        "(IdMov INTEGER CONSTRAINT indiceprim PRIMARY KEY, IdTipoProv TEXT(2), IdTipoOp TEXT(4))"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "SAT_IVA_PV_TipoOp_Cargar"
            Else
                sSQL = pfrEM_Config("SAT_IVA_PO")
                If sSQL <> "v1.00" Then
                    sSQL = "DELETE * FROM SAT_IVA_PV_TipoOp"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                    '
                    sSQL = "SAT_IVA_PV_TipoOp_Cargar"
                End If
            End If
            Err.Clear()
            '
            If sSQL = "SAT_IVA_PV_TipoOp_Cargar" Then
                ' Runs on an empty table, either just created or just cleared.
                sMsg = "Error al verificar el catálogo de IVA Tipo de Operaciones con Proveedores del SAT. Paso 1.39a"
                sSQL = "SELECT * FROM SAT_IVA_PV_TipoOp"
                adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
                adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
                adpCnfg.Fill(dstCnfg, sNomTabla)
                '
                For lP As Integer = 1 To 21
                    ' The message ends with lP, so a failure names the pairing being written.
                    sMsg = "Error al verificar el catálogo de IVA Tipo de Operaciones con Proveedores del SAT. Paso 1.39a" & lP
                    Dim sProv As String = ""
                    Dim sOp As String = ""
                    '
                    Select Case lP
                        ' Providers cover fixed index ranges: PN 1–3, PE 4–5, AC 6–11, RT 12–17
                        ' and PG 18–21, giving 3 + 2 + 6 + 6 + 4 = 21 pairings.
                        Case 1 To 3
                            sProv = "PN"
                        Case 4 To 5
                            sProv = "PE"
                        Case 6 To 11
                            sProv = "AC"
                        Case 12 To 17
                            sProv = "RT"
                        Case 18 To 21
                            sProv = "PG"
                    End Select
                    '
                    sOp = ""
                    ' Example: lP = 14 falls in the RT range and maps to "Int", and lP = 20 falls
                    ' in PG and maps to "Bint". Each of the 13 codes seeded in step 1.38 appears
                    ' at least once in this mapping.
                    Select Case lP
                        Case 1, 12, 18
                            sOp = "PSP"
                        Case 2, 13, 19
                            sOp = "Arr"
                        Case 3, 5, 16, 21
                            sOp = "Otr"
                        Case 4
                            sOp = "PSP"
                        Case 6
                            sOp = "DCFN"
                        Case 7
                            sOp = "DnCF"
                        Case 8
                            sOp = "UtRC"
                        Case 9
                            sOp = "UtLq"
                        Case 10
                            sOp = "DCFR"
                        Case 11
                            sOp = "ReDL"
                        Case 14
                            sOp = "Int"
                        Case 15
                            sOp = "Prem"
                        Case 17
                            sOp = "IEPS"
                        Case 20
                            sOp = "Bint"
                    End Select
                    '
                    If sOp = "" Then
                        ' An index added to the loop without a case here leaves sOp empty and
                        ' sounds a beep, yet the row is still inserted, with an empty IdTipoOp.
                        Beep()
                    End If
                    '
                    drwCnfg = dstCnfg.Tables("SAT_IVA_PV_TipoOp").Rows.Find(lP)
                    ' Find is called with lP, the same value stored in IdMov, so a pairing already
                    ' present is not inserted again.
                    If drwCnfg Is Nothing Then
                        Dim cmbTmp As New OleDbCommandBuilder(adpCnfg)
                        drwCnfg = dstCnfg.Tables("SAT_IVA_PV_TipoOp").NewRow
                        drwCnfg.BeginEdit()
                        '
                        drwCnfg.Item("IdMov") = lP
                        ' sProv must be one of the five codes seeded in step 1.37 (AC, PE, PG, PN,
                        ' RT).
                        drwCnfg.Item("IdTipoProv") = sProv
                        drwCnfg.Item("IdTipoOp") = sOp
                        '
                        drwCnfg.EndEdit()
                        dstCnfg.Tables(sNomTabla).Rows.Add(drwCnfg)
                        adpCnfg.Update(dstCnfg, "SAT_IVA_PV_TipoOp")
                        dstCnfg.AcceptChanges()
                    End If
                Next lP
                '
                pfrEM_Config_Guardar("SAT_IVA_PO", "v1.00")
            End If
            '
            dVerAct = 1.39
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de IVA - DIOT Paises del SAT
            ' ----------------------------------------------
            sMsg = "Error al verificar el catálogo de IVA - DIOT Paises del SAT. Paso 1.40"
            ' The country catalog is created or reset the same way, using the marker "SAT_IVA_Pa".
            sNomTabla = "SAT_IVA_Paises"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (Clave = '-')"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.40
            ' ---------------------------------
            sNomCampo = "Clave"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Clave TEXT(2) is the key; Nombre and Descripcion are TEXT(120) and must hold the
                ' longest texts below.
                sSQL = "CREATE TABLE SAT_IVA_Paises " &
                        "(Clave TEXT(2) CONSTRAINT indiceprim PRIMARY KEY, Nombre TEXT(120), Descripcion TEXT(120))"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "SAT_IVA_Paises_Cargar"
            Else
                sSQL = pfrEM_Config("SAT_IVA_Pa")
                If sSQL <> "v1.00" Then
                    sSQL = "DELETE * FROM SAT_IVA_Paises"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                    '
                    sSQL = "SAT_IVA_Paises_Cargar"
                End If
            End If
            Err.Clear()
            '
            If sSQL = "SAT_IVA_Paises_Cargar" Then
                ' The table in the database is empty here, so all 241 entries are inserted.
                sMsg = "Error al verificar el catálogo de IVA - DIOT Paises del SAT. Paso 1.40a"
                sSQL = "SELECT * FROM SAT_IVA_Paises"
                adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
                adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
                adpCnfg.Fill(dstCnfg, sNomTabla)
                '
                For lP As Integer = 1 To 241
                    ' The message ends with lP, so a failing country is named by its position.
                    sMsg = "Error al verificar el catálogo de IVA - DIOT Paises del SAT. Paso 1.40a" & lP
                    Select Case lP
                        Case 1
                            ' Each entry packs Clave, Nombre and Descripcion into one string
                            ' separated by "||". The first entry uses "0" and "-" placeholders,
                            ' and its one-character key fits TEXT(2).
                            sSQL = "0||-||-"
                        Case 2
                            sSQL = "AD||AD - Principado de Andorra||Principado de Andorra"
                        Case 3
                            sSQL = "AE||AE - Emiratos Arabes Unidos||Emiratos Arabes Unidos"
                        Case 4
                            sSQL = "AF||AF - Afganistán||Afganistán"
                        Case 5
                            sSQL = "AG||AG - Antigua y Bermuda||Antigua y Bermuda"
                        Case 6
                            sSQL = "AI||AI - Isla Anguilla||Isla Anguilla"
                        Case 7
                            sSQL = "AL||AL - República de Albania||República de Albania"
                        Case 8
                            sSQL = "AN||AN - Antillas Neerlandesas||Antillas Neerlandesas"
                        Case 9
                            sSQL = "AO||AO - República de Angola||República de Angola"
                        Case 10
                            sSQL = "AQ||AQ - Antártica||Antártica"
                        Case 11
                            sSQL = "AR||AR - Argentina||Argentina"
                        Case 12
                            sSQL = "AS||AS - Samoa Americana||Samoa Americana"
                        Case 13
                            sSQL = "AT||AT - Austria||Austria"
                        Case 14
                            sSQL = "AU||AU - Australia||Australia"
                        Case 15
                            sSQL = "AW||AW - Aruba||Aruba"
                        Case 16
                            sSQL = "AX||AX - Ascensión||Ascensión"
                        Case 17
                            sSQL = "AZ||AZ - Islas Azores||Islas Azores"
                        Case 18
                            sSQL = "BB||BB - Barbados||Barbados"
                        Case 19
                            sSQL = "BD||BD - Bangladesh||Bangladesh"
                        Case 20
                            sSQL = "BE||BE - Bélgica||Bélgica"
                        Case 21
                            sSQL = "BF||BF - Burkina Faso||Burkina Faso"
                        Case 22
                            sSQL = "BG||BG - Bulgaria||Bulgaria"
                        Case 23
                            sSQL = "BH||BH - Estado de Bahrein||Estado de Bahrein"
                        Case 24
                            sSQL = "BI||BI - Burundi||Burundi"
                        Case 25
                            sSQL = "BJ||BJ - Benin||Benin"
                        Case 26
                            sSQL = "BL||BL - Belice||Belice"
                        Case 27
                            sSQL = "BM||BM - Bermudas||Bermudas"
                        Case 28
                            sSQL = "BN||BN - Brunei Darussalam||Brunei Darussalam"
                        Case 29
                            sSQL = "BO||BO - Bolivia||Bolivia"
                        Case 30
                            sSQL = "BR||BR - Brasil||Brasil"
                        Case 31
                            sSQL = "BS||BS - Commonwealth de las Bahamas||Commonwealth de las Bahamas"
                        Case 32
                            sSQL = "BT||BT - Buthan||Buthan"
                        Case 33
                            sSQL = "BU||BU - Burma||Burma"
                        Case 34
                            sSQL = "BV||BV - Isla Bouvet||Isla Bouvet"
                        Case 35
                            sSQL = "BW||BW - Botswana||Botswana"
                        Case 36
                            sSQL = "BY||BY - Bielorrusia||Bielorrusia"
                        Case 37
                            sSQL = "CA||CA - Canadá||Canadá"
                        Case 38
                            sSQL = "CC||CC - Isla de Cocos o Kelling||Isla de Cocos o Kelling"
                        Case 39
                            sSQL = "CD||CD - Islas Canarias||Islas Canarias"
                        Case 40
                            sSQL = "CE||CE - Isla de Christmas||Isla de Christmas"
                        Case 41
                            sSQL = "CF||CF - República Centro Africana||República Centro Africana"
                        Case 42
                            sSQL = "CG||CG - Congo||Congo"
                        Case 43
                            sSQL = "CH||CH - Suiza||Suiza"
                        Case 44
                            sSQL = "CI||CI - Costa de Marfil||Costa de Marfil"
                        Case 45
                            sSQL = "CK||CK - Islas Cook||Islas Cook"
                        Case 46
                            sSQL = "CL||CL - Chile||Chile"
                        Case 47
                            sSQL = "CM||CM - Camerún||Camerún"
                        Case 48
                            sSQL = "CN||CN - China||China"
                        Case 49
                            sSQL = "CO||CO - Colombia||Colombia"
                        Case 50
                            ' The apostrophe in this text needs no escaping because the rows are
                            ' written through the CommandBuilder's parameters, not pasted into SQL
                            ' as in steps 1.07 or 1.14.
                            sSQL = "CP||CP - Campione D'Italia||Campione D'Italia"
                        Case 51
                            sSQL = "CR||CR - República de Costa Rica||República de Costa Rica"
                        Case 52
                            sSQL = "CS||CS - República Checa y República Eslovaca||República Checa y República Eslovaca"
                        Case 53
                            sSQL = "CU||CU - Cuba||Cuba"
                        Case 54
                            sSQL = "CV||CV - República de Cabo Verde||República de Cabo Verde"
                        Case 55
                            sSQL = "CX||CX - Isla de Navidad||Isla de Navidad"
                        Case 56
                            sSQL = "CY||CY - República de Chipre||República de Chipre"
                        Case 57
                            sSQL = "DD||DD - Alemania||Alemania"
                        Case 58
                            sSQL = "DJ||DJ - República de Djibouti||República de Djibouti"
                        Case 59
                            sSQL = "DK||DK - Dinamarca||Dinamarca"
                        Case 60
                            sSQL = "DM||DM - República Dominicana||República Dominicana"
                        Case 61
                            sSQL = "DN||DN - Commonwealth de Dominica||Commonwealth de Dominica"
                        Case 62
                            sSQL = "DZ||DZ - Argelia||Argelia"
                        Case 63
                            sSQL = "EC||EC - Ecuador||Ecuador"
                        Case 64
                            sSQL = "EG||EG - Egipto||Egipto"
                        Case 65
                            sSQL = "EH||EH - Sahara del Oeste||Sahara del Oeste"
                        Case 66
                            sSQL = "EO||EO - Estado Independiente de Samoa Occidental||Estado Independiente de Samoa Occidental"
                        Case 67
                            sSQL = "ES||ES - España||España"
                        Case 68
                            sSQL = "ET||ET - Etiopía||Etiopía"
                        Case 69
                            sSQL = "FI||FI - Finlandia||Finlandia"
                        Case 70
                            sSQL = "FJ||FJ - Fiji||Fiji"
                        Case 71
                            sSQL = "FK||FK - Islas Malvinas||Islas Malvinas"
                        Case 72
                            sSQL = "FM||FM - Micronesia||Micronesia"
                        Case 73
                            sSQL = "FO||FO - Islas Faroe||Islas Faroe"
                        Case 74
                            sSQL = "FR||FR - Francia||Francia"
                        Case 75
                            sSQL = "GA||GA - Gabón||Gabón"
                        Case 76
                            sSQL = "GB||GB - Gran Bretaña (Reino Unido)||Gran Bretaña (Reino Unido)"
                        Case 77
                            sSQL = "GD||GD - Granada||Granada"
                        Case 78
                            sSQL = "GF||GF - Guyana Francesa||Guyana Francesa"
                        Case 79
                            sSQL = "GH||GH - Ghana||Ghana"
                        Case 80
                            sSQL = "GI||GI - Gibraltar||Gibraltar"
                        Case 81
                            sSQL = "GJ||GJ - Groenlandia||Groenlandia"
                        Case 82
                            sSQL = "GM||GM - Gambia||Gambia"
                        Case 83
                            sSQL = "GN||GN - Guinea||Guinea"
                        Case 84
                            sSQL = "GP||GP - Guadalupe||Guadalupe"
                        Case 85
                            sSQL = "GQ||GQ - Guinea Ecuatorial||Guinea Ecuatorial"
                        Case 86
                            sSQL = "GR||GR - Grecia||Grecia"
                        Case 87
                            sSQL = "GT||GT - Guatemala||Guatemala"
                        Case 88
                            sSQL = "GU||GU - Guam||Guam"
                        Case 89
                            sSQL = "GW||GW - Guinea Bissau||Guinea Bissau"
                        Case 90
                            sSQL = "GY||GY - República de Guyana||República de Guyana"
                        Case 91
                            ' This is the longest Nombre, at 119 characters, one below the 120 of
                            ' the column; a longer text added here would fail at the Update.
                            sSQL = "GZ||GZ - Islas de Guernesey, Jersey, Alderney, Isla Great Sark, Herm, Little Sark, Berchou, Jethou, Lihou (Islas del Canal)||Islas de Guernesey, Jersey, Alderney, Isla Great Sark, Herm, Little Sark, Berchou, Jethou, Lihou (Islas del Canal)"
                        Case 92
                            sSQL = "HK||HK - Hong Kong||Hong Kong"
                        Case 93
                            sSQL = "HM||HM - Islas Heard and Mc Donald||Islas Heard and Mc Donald"
                        Case 94
                            sSQL = "HN||HN - República de Honduras||República de Honduras"
                        Case 95
                            sSQL = "HT||HT - Haití||Haití"
                        Case 96
                            sSQL = "HU||HU - Hungría||Hungría"
                        Case 97
                            sSQL = "ID||ID - Indonesia||Indonesia"
                        Case 98
                            sSQL = "IE||IE - Irlanda||Irlanda"
                        Case 99
                            sSQL = "IH||IH - Isla del Hombre||Isla del Hombre"
                        Case 100
                            sSQL = "IL||IL - Israel||Israel"
                        Case 101
                            sSQL = "IN||IN - India||India"
                        Case 102
                            sSQL = "IO||IO - Territorio Británico en el Océano Indico||Territorio Británico en el Océano Indico"
                        Case 103
                            sSQL = "IP||IP - Islas Pacífico||Islas Pacífico"
                        Case 104
                            sSQL = "IQ||IQ - Iraq||Iraq"
                        Case 105
                            sSQL = "IR||IR - Irán||Irán"
                        Case 106
                            sSQL = "IS||IS - Islandia||Islandia"
                        Case 107
                            sSQL = "IT||IT - Italia||Italia"
                        Case 108
                            sSQL = "JM||JM - Jamaica||Jamaica"
                        Case 109
                            sSQL = "JO||JO - Reino Hachemita de Jordania||Reino Hachemita de Jordania"
                        Case 110
                            sSQL = "JP||JP - Japón||Japón"
                        Case 111
                            sSQL = "KE||KE - Kenia||Kenia"
                        Case 112
                            sSQL = "KH||KH - Campuchea Democrática||Campuchea Democrática"
                        Case 113
                            sSQL = "KI||KI - Kiribati||Kiribati"
                        Case 114
                            sSQL = "KM||KM - Comoros||Comoros"
                        Case 115
                            sSQL = "KN||KN - San Kitts||San Kitts"
                        Case 116
                            sSQL = "KP||KP - República Democrática de Corea||República Democrática de Corea"
                        Case 117
                            sSQL = "KR||KR - República de Corea||República de Corea"
                        Case 118
                            sSQL = "KW||KW - Estado de Kuwait||Estado de Kuwait"
                        Case 119
                            sSQL = "KY||KY - Islas Caimán||Islas Caimán"
                        Case 120
                            sSQL = "LA||LA - República Democrática de Laos||República Democrática de Laos"
                        Case 121
                            sSQL = "LB||LB - Líbano||Líbano"
                        Case 122
                            sSQL = "LC||LC - Santa Lucía||Santa Lucía"
                        Case 123
                            sSQL = "LI||LI - Principado de Liechtenstein||Principado de Liechtenstein"
                        Case 124
                            sSQL = "LK||LK - República Socialista Democrática de Sri Lanka||República Socialista Democrática de Sri Lanka"
                        Case 125
                            sSQL = "LN||LN - Labuán||Labuán"
                        Case 126
                            sSQL = "LR||LR - República de Liberia||República de Liberia"
                        Case 127
                            sSQL = "LS||LS - Lesotho||Lesotho"
                        Case 128
                            sSQL = "LU||LU - Gran Ducado de Luxemburgo||Gran Ducado de Luxemburgo"
                        Case 129
                            sSQL = "LY||LY - Libia||Libia"
                        Case 130
                            sSQL = "MA||MA - Marruecos||Marruecos"
                        Case 131
                            sSQL = "MC||MC - Principado de Mónaco||Principado de Mónaco"
                        Case 132
                            sSQL = "MD||MD - Madeira||Madeira"
                        Case 133
                            sSQL = "MG||MG - Madagascar||Madagascar"
                        Case 134
                            sSQL = "MH||MH - República de las Islas Marshall||República de las Islas Marshall"
                        Case 135
                            sSQL = "ML||ML - Malí||Malí"
                        Case 136
                            sSQL = "MN||MN - Mongolia||Mongolia"
                        Case 137
                            sSQL = "MO||MO - Macao||Macao"
                        Case 138
                            sSQL = "MP||MP - Islas Marianas del Noreste||Islas Marianas del Noreste"
                        Case 139
                            sSQL = "MQ||MQ - Martinica||Martinica"
                        Case 140
                            sSQL = "MR||MR - Mauritania||Mauritania"
                        Case 141
                            sSQL = "MS||MS - Monserrat||Monserrat"
                        Case 142
                            sSQL = "MT||MT - Malta||Malta"
                        Case 143
                            sSQL = "MU||MU - República de Mauricio||República de Mauricio"
                        Case 144
                            sSQL = "MV||MV - República de Maldivas||República de Maldivas"
                        Case 145
                            sSQL = "MW||MW - Malawi||Malawi"
                        Case 146
                            sSQL = "MY||MY - Malasia ||Malasia "
                        Case 147
                            sSQL = "MZ||MZ - Mozambique||Mozambique"
                        Case 148
                            sSQL = "NA||NA - República de Namibia||República de Namibia"
                        Case 149
                            sSQL = "NC||NC - Nueva Caledonia||Nueva Caledonia"
                        Case 150
                            sSQL = "NE||NE - Níger||Níger"
                        Case 151
                            sSQL = "NF||NF - Isla de Norfolk||Isla de Norfolk"
                        Case 152
                            sSQL = "NG||NG - Nigeria||Nigeria"
                        Case 153
                            sSQL = "NI||NI - Nicaragua||Nicaragua"
                        Case 154
                            sSQL = "NL||NL - Holanda||Holanda"
                        Case 155
                            sSQL = "NO||NO - Noruega||Noruega"
                        Case 156
                            sSQL = "NP||NP - Nepal||Nepal"
                        Case 157
                            sSQL = "NR||NR - República de Nauru||República de Nauru"
                        Case 158
                            sSQL = "NT||NT - Zona Neutral||Zona Neutral"
                        Case 159
                            sSQL = "NU||NU - Niue||Niue"
                        Case 160
                            sSQL = "NV||NV - Nevis||Nevis"
                        Case 161
                            sSQL = "NZ||NZ - Nueva Zelandia||Nueva Zelandia"
                        Case 162
                            sSQL = "OM||OM - Sultanía de Omán||Sultanía de Omán"
                        Case 163
                            sSQL = "PA||PA - República de Panamá||República de Panamá"
                        Case 164
                            sSQL = "PE||PE - Perú||Perú"
                        Case 165
                            sSQL = "PF||PF - Polinesia Francesa||Polinesia Francesa"
                        Case 166
                            sSQL = "PG||PG - Papúa Nueva Guinea||Papúa Nueva Guinea"
                        Case 167
                            sSQL = "PH||PH - Filipinas||Filipinas"
                        Case 168
                            sSQL = "PK||PK - Pakistán||Pakistán"
                        Case 169
                            sSQL = "PL||PL - Polonia||Polonia"
                        Case 170
                            sSQL = "PM||PM - Isla de San Pedro y Miguelón||Isla de San Pedro y Miguelón"
                        Case 171
                            sSQL = "PN||PN - Pitcairn||Pitcairn"
                        Case 172
                            sSQL = "PR||PR - Estado Libre Asociado de Puerto Rico||Estado Libre Asociado de Puerto Rico"
                        Case 173
                            sSQL = "PT||PT - Portugal||Portugal"
                        Case 174
                            sSQL = "PU||PU - Patau||Patau"
                        Case 175
                            sSQL = "PW||PW - Palau||Palau"
                        Case 176
                            sSQL = "PY||PY - Paraguay||Paraguay"
                        Case 177
                            sSQL = "QA||QA - Estado de Quatar||Estado de Quatar"
                        Case 178
                            sSQL = "QB||QB - Isla Qeshm||Isla Qeshm"
                        Case 179
                            sSQL = "RE||RE - Reunión||Reunión"
                        Case 180
                            sSQL = "RO||RO - Rumania||Rumania"
                        Case 181
                            sSQL = "RW||RW - Rhuanda||Rhuanda"
                        Case 182
                            sSQL = "SA||SA - Arabia Saudita||Arabia Saudita"
                        Case 183
                            sSQL = "SB||SB - Islas Salomón||Islas Salomón"
                        Case 184
                            sSQL = "SC||SC - Seychelles Islas||Seychelles Islas"
                        Case 185
                            sSQL = "SD||SD - Sudán||Sudán"
                        Case 186
                            sSQL = "SE||SE - Suecia||Suecia"
                        Case 187
                            sSQL = "SG||SG - Singapur||Singapur"
                        Case 188
                            sSQL = "SH||SH - Santa Elena||Santa Elena"
                        Case 189
                            sSQL = "SI||SI - Archipiélago de Svalbard||Archipiélago de Svalbard"
                        Case 190
                            sSQL = "SJ||SJ - Islas Svalbard and Jan Mayen||Islas Svalbard and Jan Mayen"
                        Case 191
                            sSQL = "SK||SK - Sark||Sark"
                        Case 192
                            sSQL = "SL||SL - Sierra Leona||Sierra Leona"
                        Case 193
                            sSQL = "SM||SM - Serenísima República de San Marino||Serenísima República de San Marino"
                        Case 194
                            sSQL = "SN||SN - Senegal||Senegal"
                        Case 195
                            sSQL = "SO||SO - Somalia||Somalia"
                        Case 196
                            sSQL = "SR||SR - Surinam||Surinam"
                        Case 197
                            sSQL = "ST||ST - Sao Tome and Príncipe||Sao Tome and Príncipe"
                        Case 198
                            sSQL = "SU||SU - Países de la Ex-U.R.S.S., excepto Ucrania y Bielorusia||Países de la Ex-U.R.S.S., excepto Ucrania y Bielorusia"
                        Case 199
                            sSQL = "SV||SV - El Salvador||El Salvador"
                        Case 200
                            sSQL = "SW||SW - República de Seychelles||República de Seychelles"
                        Case 201
                            sSQL = "SY||SY - Siria||Siria"
                        Case 202
                            sSQL = "SZ||SZ - Reino de Swazilandia||Reino de Swazilandia"
                        Case 203
                            sSQL = "TC||TC - Islas Turcas y Caicos||Islas Turcas y Caicos"
                        Case 204
                            sSQL = "TD||TD - Chad||Chad"
                        Case 205
                            sSQL = "TF||TF - Territorios Franceses del Sureste||Territorios Franceses del Sureste"
                        Case 206
                            sSQL = "TG||TG - Togo||Togo"
                        Case 207
                            sSQL = "TH||TH - Thailandia||Thailandia"
                        Case 208
                            sSQL = "TK||TK - Tokelau||Tokelau"
                        Case 209
                            sSQL = "TN||TN - República de Túnez||República de Túnez"
                        Case 210
                            sSQL = "TO||TO - Reino de Tonga||Reino de Tonga"
                        Case 211
                            sSQL = "TP||TP - Timor Este||Timor Este"
                        Case 212
                            sSQL = "TR||TR - Trieste||Trieste"
                        Case 213
                            sSQL = "TS||TS - Tristán Da Cunha||Tristán Da Cunha"
                        Case 214
                            sSQL = "TT||TT - República de Trinidad y Tobago||República de Trinidad y Tobago"
                        Case 215
                            sSQL = "TU||TU - Turquía||Turquía"
                        Case 216
                            sSQL = "TV||TV - Tuvalu||Tuvalu"
                        Case 217
                            sSQL = "TW||TW - Taiwán||Taiwán"
                        Case 218
                            sSQL = "TZ||TZ - Tanzania||Tanzania"
                        Case 219
                            sSQL = "UA||UA - Ucrania||Ucrania"
                        Case 220
                            sSQL = "UG||UG - Uganda||Uganda"
                        Case 221
                            sSQL = "UM||UM - Islas menores alejadas de los Estados Unidos||Islas menores alejadas de los Estados Unidos"
                        Case 222
                            sSQL = "US||US - Estados Unidos de América||Estados Unidos de América"
                        Case 223
                            sSQL = "UY||UY - República Oriental del Uruguay||República Oriental del Uruguay"
                        Case 224
                            sSQL = "VA||VA - El Vaticano||El Vaticano"
                        Case 225
                            sSQL = "VC||VC - San Vicente y Las Granadinas||San Vicente y Las Granadinas"
                        Case 226
                            sSQL = "VE||VE - Venezuela||Venezuela"
                        Case 227
                            sSQL = "VG||VG - Islas Vírgenes Británicas||Islas Vírgenes Británicas"
                        Case 228
                            sSQL = "VI||VI - Islas Vírgenes de Estados Unidos de América||Islas Vírgenes de Estados Unidos de América"
                        Case 229
                            sSQL = "VN||VN - Vietnam||Vietnam"
                        Case 230
                            sSQL = "VU||VU - República de Vanuatu||República de Vanuatu"
                        Case 231
                            sSQL = "WF||WF - Islas Wallis y Funtuna||Islas Wallis y Funtuna"
                        Case 232
                            sSQL = "XX||XX - Otro||Otro"
                        Case 233
                            sSQL = "YD||YD - Yemen Democrática||Yemen Democrática"
                        Case 234
                            sSQL = "YE||YE - República del Yemen||República del Yemen"
                        Case 235
                            sSQL = "YU||YU - Países de la Ex-Yugoslavia||Países de la Ex-Yugoslavia"
                        Case 236
                            sSQL = "ZA||ZA - Sudáfrica||Sudáfrica"
                        Case 237
                            sSQL = "ZC||ZC - Zona Especial Canaria||Zona Especial Canaria"
                        Case 238
                            sSQL = "ZM||ZM - Zambia||Zambia"
                        Case 239
                            sSQL = "ZO||ZO - Zona Libre Ostrava||Zona Libre Ostrava"
                        Case 240
                            sSQL = "ZR||ZR - Zaire||Zaire"
                        Case 241
                            sSQL = "ZW||ZW - Zimbawe||Zimbawe"
                    End Select
                    '
                    Dim sRes As String() = Split(sSQL, "||")
                    ' Split gives three parts; for lP = 11, "AR||AR - Argentina||Argentina"
                    ' becomes Clave "AR", Nombre "AR - Argentina" and Descripcion "Argentina".
                    ' Find then checks the key.
                    drwCnfg = dstCnfg.Tables("SAT_IVA_Paises").Rows.Find(sRes(0))
                    If drwCnfg Is Nothing Then
                        ' A builder is attached to adpCnfg for each inserted row, so Update has an
                        ' INSERT to run.
                        Dim cmbTmp As New OleDbCommandBuilder(adpCnfg)
                        drwCnfg = dstCnfg.Tables("SAT_IVA_Paises").NewRow
                        drwCnfg.BeginEdit()
                        '
                        drwCnfg.Item("Clave") = sRes(0)
                        ' Nombre carries the code and the name; Descripcion carries the name
                        ' alone.
                        drwCnfg.Item("Nombre") = sRes(1)
                        drwCnfg.Item("Descripcion") = sRes(2)
                        '
                        drwCnfg.EndEdit()
                        dstCnfg.Tables(sNomTabla).Rows.Add(drwCnfg)
                        adpCnfg.Update(dstCnfg, "SAT_IVA_Paises")
                        dstCnfg.AcceptChanges()
                    End If
                Next lP
                '
                pfrEM_Config_Guardar("SAT_IVA_Pa", "v1.00")
            End If

            ' The status text shows 1.40 once all 241 countries are written or found.
            dVerAct = 1.4
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de Cuentas
            ' ----------------------------------------------
            '   Campos:
            '       IdTipoProv                          Para el Paso 1.41
            '       GastoCombustible
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.41"
            ' Catalogo_Cuentas gets five columns in one step, with a second probe for
            ' GastoCombustible, which may be the only one missing.
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.41
            ' ---------------------------------
            sNomCampo = "IdTipoProv"
            ' When IdTipoProv is absent, the first read fails and sVer keeps the earlier value, so
            ' the If below is skipped and sNomCampo stays "IdTipoProv".
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            ' Only when IdTipoProv exists is GastoCombustible probed. Example: IdTipoProv present
            ' and GastoCombustible absent leaves sNomCampo "GastoCombustible" and sVer
            ' "IdTipoProv", which selects the second branch below.
            If sNomCampo = sVer Then
                ' sVer is left at "IdTipoProv" when this second read fails, and that is the
                ' mismatch the second branch tests for.
                sNomCampo = "GastoCombustible"
                sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            End If
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer And sNomCampo = "IdTipoProv" Then
                ' All five columns are added together, so a table without IdTipoProv also lacks
                ' GastoCombustible, and no second ALTER is needed.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD IdTipoProv TEXT(2), IdTipoOp TEXT(4), IdFiscal TEXT(50), Pais_IVA TEXT(2), GastoCombustible LOGICAL"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = '-'"
                ' sNomCampo is still "IdTipoProv" here. The four text columns get "-" and
                ' GastoCombustible gets 0, one UPDATE for each.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET IdTipoOp = '-'"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET IdFiscal = '-'"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET Pais_IVA = '-'"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET GastoCombustible = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            Else
                ' Only GastoCombustible is missing in this branch; it is added and set to 0 in
                ' every row.
                If sNomCampo <> sVer And sNomCampo = "GastoCombustible" Then
                    sSQL = "ALTER TABLE " & sNomTabla & " ADD GastoCombustible LOGICAL"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                    '
                    sSQL = "UPDATE " & sNomTabla & " SET GastoCombustible = 0"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                End If
            End If
            Err.Clear()
            '
            dVerAct = 1.41
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el archivo de las Operaciones con Terceros
            ' ----------------------------------------------
            '	Campos:
            '       IdMovOpT                                Para el Paso 1.42
            '       EsCombustible
            ' ----------------------------------------------
            sMsg = "Error al verificar la tabla de las Operaciones con Terceros. Paso 1.42"
            ' Same two-level probe as step 1.41: IdMovOpT decides whether the table exists, and
            ' EsCombustible is checked only when it does.
            sNomTabla = "SAT_Operaciones_Terceros"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovOpT = 0)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.42
            ' ---------------------------------
            sNomCampo = "IdMovOpT"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            ' Example: a table from before EsCombustible gives sNomCampo "EsCombustible" and sVer
            ' "IdMovOpT", which leads to the ALTER branch below.
            If sNomCampo = sVer Then
                sNomCampo = "EsCombustible"
                sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            End If
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer And sNomCampo = "IdMovOpT" Then
                ' A new table already has EsCombustible, IVA_8_Importe, IVA16_NoDeducible and
                ' IVA8_NoDeducible, so steps 1.67 and 1.69 find them and add nothing.
                sSQL = "CREATE TABLE SAT_Operaciones_Terceros " &
                        "(IdMovOpT COUNTER CONSTRAINT indiceprim PRIMARY KEY, IdPoliza LONG, IdMovPoliza LONG, " &
                        "IdCta LONG, Fecha DATE, Mes INTEGER, " &
                        "ImporteSIVA DOUBLE, " &
                        "IVA_16_Importe DOUBLE, " &
                        "IVA_8_Importe DOUBLE, " &
                        "IVA_0_Importe DOUBLE, " &
                        "IVA_Exento_Importe DOUBLE, " &
                        "IVA_NoDeducible DOUBLE, " &
                        "IVA16_NoDeducible DOUBLE, " &
                        "IVA8_NoDeducible DOUBLE, " &
                        "IVA_Porc_NoDeducible DOUBLE, " &
                        "IVA_Retenido DOUBLE, " &
                        "Importacion LOGICAL, EsCombustible LOGICAL, OpTerceros LOGICAL, ModManual LOGICAL, Verificado LOGICAL" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            Else
                ' Only tables made before EsCombustible existed take this path; the new column is
                ' then set to 0 in every row.
                If sNomCampo <> sVer And sNomCampo = "EsCombustible" Then
                    sSQL = "ALTER TABLE " & sNomTabla & " ADD EsCombustible LOGICAL"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                    '
                    sSQL = "UPDATE " & sNomTabla & " SET EsCombustible = 0"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                End If
            End If
            Err.Clear()
            '
            dVerAct = 1.42
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el archivo de las Operaciones con Terceros
            ' ----------------------------------------------
            '	Campos:
            '       IdMovOpTA                   Para el Paso 1.43
            '       EsCombustible
            ' ----------------------------------------------
            sMsg = "Error al verificar la tabla del Acumulado de las Operaciones con Terceros. Paso 1.43"
            ' The accumulated table follows the same two-level probe as SAT_Operaciones_Terceros.
            sNomTabla = "SAT_Operaciones_Terceros_Acum"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovOpTA = 0)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.43
            ' ---------------------------------
            sNomCampo = "IdMovOpTA"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            If sNomCampo = sVer Then
                sNomCampo = "EsCombustible"
                sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            End If
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer And sNomCampo = "IdMovOpTA" Then
                ' A new table already has EsCombustible, IVA_8_Importe, IVA16_NoDeducible and
                ' IVA8_NoDeducible, so steps 1.68 and 1.70 add nothing to it.
                sSQL = "CREATE TABLE SAT_Operaciones_Terceros_Acum " &
                        "(IdMovOpTA COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                        "IdCta LONG, Mes INTEGER, " &
                        "ImporteSIVA DOUBLE, " &
                        "IVA_16_Importe DOUBLE, " &
                        "IVA_8_Importe DOUBLE, " &
                        "IVA_0_Importe DOUBLE, " &
                        "IVA_Exento_Importe DOUBLE, " &
                        "IVA_NoDeducible DOUBLE, " &
                        "IVA_Retenido DOUBLE, " &
                        "IVA_16_Importacion DOUBLE, " &
                        "IVA_Exento_Importacion DOUBLE, " &
                        "IVA16_NoDeducible DOUBLE, " &
                        "IVA8_NoDeducible DOUBLE, " &
                        "IVA_NoDeducible_Importacion DOUBLE, " &
                        "EsCombustible LOGICAL, " &
                        "Individual LOGICAL, Verificado LOGICAL" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            Else
                If sNomCampo <> sVer And sNomCampo = "EsCombustible" Then
                    sSQL = "ALTER TABLE " & sNomTabla & " ADD EsCombustible LOGICAL"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                    '
                    sSQL = "UPDATE " & sNomTabla & " SET EsCombustible = 0"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                End If
            End If
            Err.Clear()
            '
            dVerAct = 1.43
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de Cuentas
            ' ----------------------------------------------
            '   Campos:
            '       IVA_Porc                         Para el Paso 1.44
            '       IVA_Retencion                    Para el Paso 1.44
            '       IVA_NoDeducible
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.44"
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.44
            ' ---------------------------------
            sNomCampo = "IVA_Porc"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Three columns are added together and only IVA_Porc is probed; the three UPDATEs
                ' below give each its starting value.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD IVA_Porc DOUBLE, IVA_Retencion DOUBLE, IVA_NoDeducible DOUBLE"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0.16"
                ' IVA_Porc starts at 0.16 in every account, stored as that decimal and not as 16,
                ' while IVA_NoDeducible and IVA_Retencion start at 0.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET IVA_NoDeducible = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET IVA_Retencion = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.44
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar la Empresa
            ' ----------------------------------------------
            '   Campos:
            '       CIEC                            Para el Paso 1.45
            ' ----------------------------------------------
            sMsg = "Error al verificar la Empresa. Paso 1.45"
            ' Empresa is probed in steps 1.45 to 1.48, 1.50, 1.53, 1.59 and 1.81, each time for
            ' one column. A missing Empresa table stops the update at this Fill.
            sNomTabla = "Empresa"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdEmpresa = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.45
            ' ---------------------------------
            sNomCampo = "CIEC"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' CIEC is TEXT(50) and set to an empty string in every row.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " TEXT(50)"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = ''"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.45
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar la Empresa
            ' ----------------------------------------------
            '   Campos:
            '       Cierre_Ejercicio                Para el Paso 1.46
            ' ----------------------------------------------
            sMsg = "Error al verificar la Empresa. Paso 1.46"
            sNomTabla = "Empresa"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdEmpresa = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.46
            ' ---------------------------------
            sNomCampo = "Cierre_Ejercicio"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Cierre_Ejercicio is a Yes/No column and set to 0 (False) in every row.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " LOGICAL"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.46
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar la Empresa
            ' ----------------------------------------------
            '   Campos:
            '       IdCta_CP_IVA_AP                 Para el Paso 1.47
            '       IdCta_CP_IVA_AC
            ' ----------------------------------------------
            sMsg = "Error al verificar la Empresa. Paso 1.47"
            sNomTabla = "Empresa"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdEmpresa = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.47
            ' ---------------------------------
            sNomCampo = "IdCta_CP_IVA_AP"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Two columns are added by separate ALTERs and only the first is probed. If the
                ' first ALTER succeeds and the second fails, the next run finds IdCta_CP_IVA_AP
                ' and does not add IdCta_CP_IVA_AC.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " LONG"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()

                ' Both new account columns are then set to 0.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD IdCta_CP_IVA_AC LONG"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()

                sSQL = "UPDATE " & sNomTabla & " SET IdCta_CP_IVA_AC = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.47
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar la Empresa
            ' ----------------------------------------------
            '   Campos:
            '       IdCta_CP_IVA_TR                 Para el Paso 1.48
            '       IdCta_CP_IVA_TP
            ' ----------------------------------------------
            sMsg = "Error al verificar la Empresa. Paso 1.48"
            sNomTabla = "Empresa"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdEmpresa = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.48
            ' ---------------------------------
            sNomCampo = "IdCta_CP_IVA_TR"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Same two-ALTER pattern as step 1.47, with IdCta_CP_IVA_TR probed and
                ' IdCta_CP_IVA_TP added after it.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " LONG"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()

                sSQL = "ALTER TABLE " & sNomTabla & " ADD IdCta_CP_IVA_TP LONG"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()

                sSQL = "UPDATE " & sNomTabla & " SET IdCta_CP_IVA_TP = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.48
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el archivo de la Inversiones
            ' ----------------------------------------------
            '	Campos:
            '       IdMovInv                                Para el Paso 1.49
            ' ----------------------------------------------
            sMsg = "Error al verificar la tabla de las Inversiones. Paso 1.49"
            sNomTabla = "Inversiones"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovInv = 0)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.49
            ' ---------------------------------
            sNomCampo = "IdMovInv"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Inversiones is created in one statement; the probe only checks that IdMovInv
                ' exists.
                sSQL = "CREATE TABLE Inversiones " &
                        "(IdMovInv COUNTER CONSTRAINT indiceprim PRIMARY KEY, Concepto TEXT(100), " &
                        "fCompra DATE, vCompra DOUBLE, DepreciacionAnual DOUBLE, " &
                        "Enajenada LOGICAL, fEnajenada DATE, DeduccionInmediata LOGICAL, porcDeduccionInmediata DOUBLE, " &
                        "IdCtaAct LONG, IdCtaGas LONG, " &
                        "Activo LOGICAL" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.49
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar la Empresa
            ' ----------------------------------------------
            '   Campos:
            '       IdCta_CP_Ventas                 Para el Paso 1.50
            ' ----------------------------------------------
            sMsg = "Error al verificar la Empresa. Paso 1.50"
            sNomTabla = "Empresa"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdEmpresa = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.50
            ' ---------------------------------
            sNomCampo = "IdCta_CP_Ventas"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' IdCta_CP_Ventas is a LONG and starts at 0 in every row.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " LONG"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.5
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar la tabla de los Saldos de Cuentas
            ' ----------------------------------------------
            '	Campos:
            '       IdMov                               Para el Paso 1.51
            ' ----------------------------------------------
            sMsg = "Error al verificar la tabla de los Saldos de Cuentas. Paso 1.51"
            ' Repeats the Catalogo_Saldo check of step 1.18a for databases that start this group
            ' without having run the first group.
            sNomTabla = "Catalogo_Saldo"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMov = 0)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '       IdMov                               Para el Paso 1.51
            ' ---------------------------------
            sNomCampo = "IdMov"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Same definition as step 1.18a, so the table has the same columns whichever step
                ' created it.
                sSQL = "CREATE TABLE Catalogo_Saldo " &
                    "( IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                    "IdCta LONG, " &
                    "SubCtaDe Text(50), " &
                    "Afectable LOGICAL, " &
                    "Periodo INTEGER, " &
                    "Saldo_Inicial DOUBLE, " &
                    "Debe DOUBLE, " &
                    "Haber DOUBLE, " &
                    "Saldo_Final DOUBLE, " &
                    "UltimaAct DATE, " &
                    "Naturaleza_Manejo LONG, " &
                    "SaldoInicial DOUBLE, " &
                    "SaldoFinal DOUBLE" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.51
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Verificar los datos de los Tipos de Cuentas
            ' ----------------------------------------------
            sMsg = "Error al verificar los de Datos de los Tipos de Cuentas. Paso 1.52"
            ' The load is limited to the six codes checked below; Find still works because
            ' AddWithKey loads the key.
            sNomTabla = "Catalogo_CtaEspeciales"
            sSQL = "SELECT Catalogo_CtaEspeciales.* FROM Catalogo_CtaEspeciales"
            ' The IN list and the Choose lists below must name the same six codes; a code left out
            ' of the IN list would never be found and would be inserted again on each run, where
            ' the key makes that insert fail.
            sSQL = sSQL & " WHERE (Catalogo_CtaEspeciales.IdCtaEspecial In('CL.A', 'PV.A', 'CST.A', 'GST.A', 'BAN.A', 'CAJ.A'))"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' The codes and their names are matched by index, as in step 1.07.
            For lP As Integer = 1 To 6
                ' A code already present is skipped, so the step can run again.
                drwCnfg = dstCnfg.Tables(sNomTabla).Rows.Find(Choose(lP, "CL.A", "PV.A", "CST.A", "GST.A", "BAN.A", "CAJ.A"))
                If drwCnfg Is Nothing Then
                    Dim cmbTmp As New OleDbCommandBuilder(adpCnfg)
                    drwCnfg = dstCnfg.Tables(sNomTabla).NewRow
                    drwCnfg.BeginEdit()
                    '
                    drwCnfg.Item("IdCtaEspecial") = Choose(lP, "CL.A", "PV.A", "CST.A", "GST.A", "BAN.A", "CAJ.A")
                    ' The names are used as written; CST.A and GST.A receive the same text as
                    ' PV.A.
                    drwCnfg.Item("NomCtaEspecial") = Choose(lP, "Cuenta Afectable de Clientes", "Cuenta Afectable de Proveedores", "Cuenta Afectable de Proveedores", "Cuenta Afectable de Proveedores", "Cuenta Afectable de Bancos", "Cuenta Afectable de Caja")
                    '
                    drwCnfg.EndEdit()
                    dstCnfg.Tables(sNomTabla).Rows.Add(drwCnfg)
                    ' Each new code is written and accepted on its own, through a builder created
                    ' in the same pass.
                    adpCnfg.Update(dstCnfg, sNomTabla)
                    dstCnfg.AcceptChanges()
                End If
            Next lP
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            '
            dVerAct = 1.52
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar la Empresa
            ' ----------------------------------------------
            '   Campos:
            '       IdCta_CP_Costos                 Para el Paso 1.53
            ' ----------------------------------------------
            sMsg = "Error al verificar la Empresa. Paso 1.53"
            sNomTabla = "Empresa"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdEmpresa = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.53
            ' ---------------------------------
            sNomCampo = "IdCta_CP_Costos"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' IdCta_CP_Costos is a LONG and starts at 0 in every row.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " LONG"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.53
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de Cuentas
            ' ----------------------------------------------
            '   Campos:
            '       NivelTipoCuenta                 Para el Paso 1.54
            '       NivelSistema                    Para el Paso 1.54
            '       ISR_Integra                     Para el Paso 1.54
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.54"
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.54
            ' ---------------------------------
            sNomCampo = "NivelTipoCuenta"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Three INTEGER columns are added together and only NivelTipoCuenta is probed.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD NivelTipoCuenta INTEGER, NivelSistema INTEGER, ISR_Integra INTEGER"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET NivelTipoCuenta = -1"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET NivelSistema = -1"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET ISR_Integra = 0"
                ' ISR_Integra is first set to 0 in every row, and the next UPDATE sets some rows
                ' to -1. Swapping the two UPDATEs would put every row back to 0.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET ISR_Integra = -1 WHERE (TipoCuenta In('Ing', 'Cos', 'Gas'))"
                ' Only accounts whose TipoCuenta is 'Ing', 'Cos' or 'Gas' get -1. Example: an
                ' account with TipoCuenta 'Act' keeps 0.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.54
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar la tabla de los Tipo de Determinación del ISR
            ' ----------------------------------------------
            '	Campos:
            '       IdTipoDetermina                     Para el Paso 1.55
            ' ----------------------------------------------
            sMsg = "Error al verificar la tabla de los Tipo de Determinación del ISR. Paso 1.55"
            ' ISR_Tipo_Determina may be absent, so the adapter and Fill are inside Resume Next.
            sNomTabla = "ISR_Tipo_Determina"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdTipoDetermina = 0)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            '       IdTipoDetermina                     Para el Paso 1.55
            sNomCampo = "IdTipoDetermina"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' IdTipoDetermina is a plain INTEGER key, so the seed step below writes the key
                ' values itself.
                sSQL = "CREATE TABLE ISR_Tipo_Determina " &
                    "(IdTipoDetermina INTEGER CONSTRAINT indiceprim PRIMARY KEY, Tipo_Determina Text(50))"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            dVerAct = 1.55
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Verificar los registros de los Tipos de Determinación del ISR
            ' ----------------------------------------------
            dVerAct = 1.551
            ' dVerAct is set to 1.551 before this step, so a failure in the seeding records 1.551,
            ' which displays as 1.55.
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()
            sMsg = "Error al verificar la tabla de los Tipo de Determinación del ISR. Paso 1.56"
            sNomTabla = "ISR_Tipo_Determina"
            sSQL = "SELECT * FROM " & sNomTabla
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' Seeding depends on the row count, so a table with ten or more rows is not checked
            ' even if a code is absent.
            If dstCnfg.Tables(sNomTabla).Rows.Count < 10 Then
                For lP As Integer = 1 To 10
                    ' Codes and texts are chosen by the same index; for example lP = 5 gives code
                    ' 20 with "Aplicación a Gastos".
                    Dim iP As Integer = Choose(lP, 0, 10, 11, 12, 20, 21, 22, 30, 31, 32)
                    sNomCampo = Choose(lP, "No aplica", "Aplicación a Ingresos", "Devolución de Ingresos", "Ingresos no Acumulables", "Aplicación a Gastos", "Devolución de Gastos", "Gastos no Deducibles", "Aplicación a Costos", "Devolución de Costos", "Costos no Deducibles")
                    Dim drwTS As DataRow = dstCnfg.Tables(sNomTabla).Rows.Find(iP)
                    If drwTS Is Nothing Then
                        sSQL = "INSERT INTO " & sNomTabla & "(IdTipoDetermina, Tipo_Determina)"
                        ' The code is written without quotes because the column is numeric; the
                        ' text is quoted, so it must not contain an apostrophe.
                        sSQL = sSQL & " VALUES (" & iP & ", '" & sNomCampo & "')"
                        cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                        cmdCnfg.ExecuteNonQuery()
                    End If
                Next lP
            End If
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            Err.Clear()
            '
            dVerAct = 1.56
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de Cuentas
            ' ----------------------------------------------
            '   Campos:
            '       IdTemp1                         Para el Paso 1.57
            '       IdTemp2
            '       IdTemp3
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.57"
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.57
            ' ---------------------------------
            sNomCampo = "IdTemp1"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Three LONG columns are added together, with only IdTemp1 probed.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD IdTemp1 LONG, IdTemp2 LONG, IdTemp3 LONG"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET IdTemp1 = -1, IdTemp2 = -1, IdTemp3 = -1"
                ' All three start at -1 in every row.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.57
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de Cuentas
            ' ----------------------------------------------
            '   Campos:
            '       FactorAplicacion                 Para el Paso 1.58
            '       CoPropiedad
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.58"
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.58
            ' ---------------------------------
            sNomCampo = "FactorAplicacion"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' FactorAplicacion and CoPropiedad are added together, with only FactorAplicacion
                ' probed.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD FactorAplicacion DOUBLE, CoPropiedad LOGICAL"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET FactorAplicacion = 1, CoPropiedad = 0"
                ' FactorAplicacion starts at 1 and CoPropiedad at 0 (False) in every row.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.58
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar la Empresa
            ' ----------------------------------------------
            '   Campos:
            '       IdCta_Banco                 Para el Paso 1.59
            ' ----------------------------------------------
            sMsg = "Error al verificar la Empresa. Paso 1.59"
            sNomTabla = "Empresa"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdEmpresa = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.59
            ' ---------------------------------
            sNomCampo = "IdCta_Banco"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' IdCta_Banco is a LONG and starts at 0 in every row.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " LONG"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.59
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()
        End If
        '
        If dVersion < 1.8 Then

            ' ----------------------------------------------
            ' Actualizar el Catalogo de Cuentas
            ' ----------------------------------------------
            '   Campos:
            '       EsCombustible                           Para el Paso 1.60
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.60"
            ' Third group, for databases recorded below 1.8; earlier groups run first when
            ' dVersion is lower.
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.60
            ' ---------------------------------
            sNomCampo = "EsCombustible"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' EsCombustible is added to Catalogo_Cuentas as Yes/No and set to 0 in every row.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " LOGICAL"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.6
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Verificar los datos de la Determinación del ISR
            ' ----------------------------------------------
            sMsg = "Error al verificar los datos de la Determinación del ISR. Paso 1.61"
            ' The filter uses -1 instead of 0; only the schema is read.
            sNomTabla = "ISR_Determina_Declara"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdDeclara = -1)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            '       IdDeclara                        Para el Paso 1.61
            sNomCampo = "IdDeclara"
            ' Preset so that, when the table is absent and the read below fails, sVer holds "-"
            ' and cannot match "IdDeclara".
            sVer = "-"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            If sNomCampo = sVer Then

            End If
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' This definition appears again in steps 1.63 and 1.66. All three copies must stay
                ' identical, or one step would drop the table that another just built.
                sSQL = "CREATE TABLE ISR_Determina_Declara " &
                    "(" &
                        "IdDeclara COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                        "Ejercicio INTEGER, " &
                        "Mes INTEGER, " &
                        "c_RegimenFiscal TEXT(3), " &
                        "TipoDec INTEGER, " &
                        "DeducibilidadFiscal INTEGER, " &
                        "CoefUtil DOUBLE, " &
                        "UtilidadFiscalAnterior DOUBLE, " &
                        "EjerciciosEnRegimen INTEGER, " &
                        "ISR DOUBLE, " &
                        "Provisional_ISR DOUBLE, " &
                        "AcumuladoProv_ISR DOUBLE, " &
                        "Diferimiento_ISR DOUBLE, " &
                        "DatosModUs_ISR DOUBLE, " &
                        "IVA_PendA DOUBLE, " &
                        "IVA_PendT DOUBLE, " &
                        "ISR_VerifID DOUBLE, " &
                        "ISR_VerifAct DOUBLE, " &
                        "ISR_VerifAcum DOUBLE, " &
                        "ISR_VerifIntegra DOUBLE, " &
                        "ManejoDedducionCiega INTEGER" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.61
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Verificar los datos de la Determinación del ISR
            ' ----------------------------------------------
            sMsg = "Error al verificar los datos de la Determinación del ISR. Paso 1.62"
            sNomTabla = "ISR_Determina_Movimientos"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMov = -1)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            '       IdMov                               Para el Paso 1.62
            sNomCampo = "IdMov"
            ' Preset to "-" for the same reason as in step 1.61.
            sVer = "-"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' This definition appears again in step 1.64; both copies must match.
                sSQL = "CREATE TABLE ISR_Determina_Movimientos " &
                        "(IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                        "IdDeclara LONG, " &
                        "IdCta LONG, " &
                        "TipoCuenta TEXT(3), " &
                        "ISR_Integra INTEGER, " &
                        "Acumulado DOUBLE, " &
                        "Importe DOUBLE" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.62
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar los datos de la Determinación del ISR
            ' ----------------------------------------------
            '   Campos:
            '       ISR_VerifID                     Para el Paso 1.63
            ' ----------------------------------------------
            sMsg = "Error al verificar los datos de la Determinación del ISR. Paso 1.63"
            sNomTabla = "ISR_Determina_Declara"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdDeclara = -1)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.63
            ' ---------------------------------
            sNomCampo = "ISR_VerifID"
            ' On a table created in step 1.61, ISR_VerifID is present, so this step does nothing.
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' --------------------------------------
                '   Campos
                '       IdDeclara                        Para el Paso 1.61
                ' --------------------------------------
                sSQL = "DROP TABLE ISR_Determina_Declara"
                ' Dropping the table deletes its rows; the new table starts empty. This path is
                ' taken only when the existing table has no ISR_VerifID column.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "CREATE TABLE ISR_Determina_Declara " &
                    "(" &
                        "IdDeclara COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                        "Ejercicio INTEGER, " &
                        "Mes INTEGER, " &
                        "c_RegimenFiscal TEXT(3), " &
                        "TipoDec INTEGER, " &
                        "DeducibilidadFiscal INTEGER, " &
                        "CoefUtil DOUBLE, " &
                        "UtilidadFiscalAnterior DOUBLE, " &
                        "EjerciciosEnRegimen INTEGER, " &
                        "ISR DOUBLE, " &
                        "Provisional_ISR DOUBLE, " &
                        "AcumuladoProv_ISR DOUBLE, " &
                        "Diferimiento_ISR DOUBLE, " &
                        "DatosModUs_ISR DOUBLE, " &
                        "IVA_PendA DOUBLE, " &
                        "IVA_PendT DOUBLE, " &
                        "ISR_VerifID DOUBLE, " &
                        "ISR_VerifAct DOUBLE, " &
                        "ISR_VerifAcum DOUBLE, " &
                        "ISR_VerifIntegra DOUBLE, " &
                        "ManejoDedducionCiega INTEGER" &
                    ")"
                ' The definition matches step 1.61, so step 1.66 finds ManejoDedducionCiega and
                ' keeps the table.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.63
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Verificar los datos de la Determinación del ISR
            ' ----------------------------------------------
            sMsg = "Error al verificar los datos de la Determinación del ISR. Paso 1.64"
            sNomTabla = "ISR_Determina_Movimientos"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMov = -1)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            '       ISR_Integra                        Para el Paso 1.64
            sNomCampo = "ISR_Integra"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Drops ISR_Determina_Movimientos with its rows when ISR_Integra is absent, then
                ' recreates it with the definition of step 1.62.
                sSQL = "DROP TABLE ISR_Determina_Movimientos"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "CREATE TABLE ISR_Determina_Movimientos " &
                        "(IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                        "IdDeclara LONG, " &
                        "IdCta LONG, " &
                        "TipoCuenta TEXT(3), " &
                        "ISR_Integra INTEGER, " &
                        "Acumulado DOUBLE, " &
                        "Importe DOUBLE" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.64
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de Cuentas
            ' ----------------------------------------------
            '   Campos:
            '       Ninguno                         Para el Paso 1.65
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.65"
            sNomTabla = "Catalogo_Cuentas"
            ' Looks for the account numbered 213-00-000 carrying CodAgrup 212 and the one carrying
            ' CodAgrup 213.
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE ((NumCta = '213-00-000' AND CodAgrup = '212') OR (NumCta = '213-00-000' AND CodAgrup = '213'))"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.65
            ' ---------------------------------
            If dstCnfg.Tables(sNomTabla).Rows.Count > 1 Then
                ' These hold the IdCta of the account coded 212 and of the one coded 213; 0 means
                ' not found.
                Dim lSubCtaDe As Long = 0
                Dim lSubCta213 As Long = 0
                '
                sSQL = "UPDATE " & sNomTabla & " SET NumCta = '212-00-000' WHERE (NumCta = '213-00-000' AND CodAgrup = '212')"
                ' The account coded 212 is renumbered to 212-00-000 in the database. dstCnfg still
                ' holds the old NumCta, but the loop below reads only CodAgrup and IdCta.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                lSubCtaDe = 0
                lSubCta213 = 0
                ' Rows are late-bound Objects, so oRow("CodAgrup") = 212 compares a text value
                ' with a number, and VB converts it so that "212" matches 212.
                For Each oRow As Object In dstCnfg.Tables(sNomTabla).Rows
                    If oRow("CodAgrup") = 212 Then
                        lSubCtaDe = oRow("IdCta")
                    ElseIf oRow("CodAgrup") = 213 Then
                        lSubCta213 = oRow("IdCta")
                    End If
                    '
                    If lSubCtaDe > 0 And lSubCta213 > 0 Then
                        ' The loop stops as soon as both accounts have been found.
                        Exit For
                    End If
                Next oRow
                '
                If lSubCta213 > 0 Then
                    ' Example: lSubCtaDe = 50 and lSubCta213 = 51. Subaccounts coded 213.01 to
                    ' 213.07 under parent 50 move to parent 51.
                    sSQL = "UPDATE " & sNomTabla & " SET IdSubCtaDe = " & lSubCta213 & " WHERE (CodAgrup In('213.01', '213.02', '213.03', '213.04', '213.05', '213.06', '213.07') AND IdSubCtaDe = " & lSubCtaDe & ")"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                End If
                '
                If lSubCtaDe > 0 Then
                    ' Subaccounts coded 212.01 under either parent are moved to the 212 account,
                    ' and their SubCtaDe text is set to 212-00-000. In the example, a 212.01 row
                    ' under 51 moves to 50.
                    sSQL = "UPDATE " & sNomTabla & " SET IdSubCtaDe = " & lSubCtaDe & ", SubCtaDe = '212-00-000' WHERE (CodAgrup = '212.01' AND IdSubCtaDe In(" & lSubCtaDe & ", " & lSubCta213 & "))"
                    cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                    cmdCnfg.ExecuteNonQuery()
                End If
            End If
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            '
            dVerAct = 1.65
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar los datos de la Determinación del ISR
            ' ----------------------------------------------
            '   Campos:
            '       ManejoDedducionCiega                        Para el Paso 1.66
            ' ----------------------------------------------
            sMsg = "Error al verificar los datos de la Determinación del ISR. Paso 1.66"
            ' Third check of ISR_Determina_Declara, this time for ManejoDedducionCiega.
            sNomTabla = "ISR_Determina_Declara"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdDeclara = -1)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.66
            ' ---------------------------------
            sNomCampo = "ManejoDedducionCiega"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' --------------------------------------
                '   Campos
                '       IdDeclara                        Para el Paso 1.61
                ' --------------------------------------
                sSQL = "DROP TABLE ISR_Determina_Declara"
                ' Dropping deletes the stored declarations; this happens only when the table lacks
                ' ManejoDedducionCiega.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "CREATE TABLE ISR_Determina_Declara " &
                    "(" &
                        "IdDeclara COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                        "Ejercicio INTEGER, " &
                        "Mes INTEGER, " &
                        "c_RegimenFiscal TEXT(3), " &
                        "TipoDec INTEGER, " &
                        "DeducibilidadFiscal INTEGER, " &
                        "CoefUtil DOUBLE, " &
                        "UtilidadFiscalAnterior DOUBLE, " &
                        "EjerciciosEnRegimen INTEGER, " &
                        "ISR DOUBLE, " &
                        "Provisional_ISR DOUBLE, " &
                        "AcumuladoProv_ISR DOUBLE, " &
                        "Diferimiento_ISR DOUBLE, " &
                        "DatosModUs_ISR DOUBLE, " &
                        "IVA_PendA DOUBLE, " &
                        "IVA_PendT DOUBLE, " &
                        "ISR_VerifID DOUBLE, " &
                        "ISR_VerifAct DOUBLE, " &
                        "ISR_VerifAcum DOUBLE, " &
                        "ISR_VerifIntegra DOUBLE, " &
                        "ManejoDedducionCiega INTEGER" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.66
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el archivo de las Operaciones con Terceros
            ' ----------------------------------------------
            '	Campos:
            '       IVA_8_Importe               Para el Paso 1.67
            ' ----------------------------------------------
            sMsg = "Error al verificar la tabla de las Operaciones con Terceros. Paso 1.67"
            ' IVA_8_Importe is checked in a different way: the column name is read straight into
            ' sNomCampo instead of into sVer.
            sNomTabla = "SAT_Operaciones_Terceros"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovOpT = 0)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            '   Paso 1.67
            sNomCampo = dstCnfg.Tables(sNomTabla).Columns("IVA_8_Importe").ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> "IVA_8_Importe" Then
                ' If the column is absent, the read fails and sNomCampo keeps its earlier value
                ' ("ManejoDedducionCiega" from step 1.66), which differs from "IVA_8_Importe", so
                ' the column is added and set to 0.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD IVA_8_Importe DOUBLE"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET IVA_8_Importe = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.67
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el archivo de las Operaciones con Terceros
            ' ----------------------------------------------
            '	Campos:
            '       IVA_8_Importe               Para el Paso 1.68
            ' ----------------------------------------------
            sMsg = "Error al verificar la tabla de las Operaciones con Terceros. Paso 1.68"
            sNomTabla = "SAT_Operaciones_Terceros_Acum"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovOpTA = 0)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            '   Paso 1.68
            sNomCampo = "-"
            ' Preset to "-" above so a failed read leaves a value that cannot equal
            ' "IVA_8_Importe", whatever the step before stored.
            sNomCampo = dstCnfg.Tables(sNomTabla).Columns("IVA_8_Importe").ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> "IVA_8_Importe" Then
                sSQL = "ALTER TABLE " & sNomTabla & " ADD IVA_8_Importe DOUBLE"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET IVA_8_Importe = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.68
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el archivo de las Operaciones con Terceros
            ' ----------------------------------------------
            '	Campos:
            '       IVA16_NoDeducible               Para el Paso 1.69
            '       IVA8_NoDeducible
            ' ----------------------------------------------
            sMsg = "Error al verificar la tabla de las Operaciones con Terceros. Paso 1.69"
            ' Tables created in step 1.42 already have both columns, so this adds them only to
            ' older tables.
            sNomTabla = "SAT_Operaciones_Terceros"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovOpT = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            '   Paso 1.69
            sNomCampo = "IVA16_NoDeducible"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Two columns are added together with only IVA16_NoDeducible probed, and both are
                ' set to 0.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD IVA16_NoDeducible DOUBLE, IVA8_NoDeducible DOUBLE"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET IVA16_NoDeducible = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET IVA8_NoDeducible = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.69
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el archivo de las Operaciones con Terceros
            ' ----------------------------------------------
            '	Campos:
            '       IVA16_NoDeducible               Para el Paso 1.70
            '       IVA8_NoDeducible
            ' ----------------------------------------------
            sMsg = "Error al verificar la tabla de las Operaciones con Terceros. Paso 1.70"
            ' Same check as step 1.69 for the accumulated table.
            sNomTabla = "SAT_Operaciones_Terceros_Acum"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovOpTA = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            '   Paso 1.70
            sNomCampo = "IVA16_NoDeducible"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Both columns are added together and set to 0 in every row.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD IVA16_NoDeducible DOUBLE, IVA8_NoDeducible DOUBLE"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET IVA16_NoDeducible = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET IVA8_NoDeducible = 0"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.7
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el archivo de la Tablas de los Tipos de Determinación del ISR
            ' ----------------------------------------------
            '	Campos:
            '       --                                  Para el Paso 1.71
            ' ----------------------------------------------
            sMsg = "Error al verificar la tabla de los Tipo de Determinación del ISR. Paso 1.71"
            ' Repeats the ISR type seeding of step 1.56 for databases that start in this group.
            sNomTabla = "ISR_Tipo_Determina"
            sSQL = "SELECT * FROM " & sNomTabla
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.71
            ' ---------------------------------
            If dstCnfg.Tables(sNomTabla).Rows.Count < 10 Then
                ' Same codes and texts as step 1.56; codes already present are skipped.
                For lP As Integer = 1 To 10
                    Dim iP As Integer = Choose(lP, 0, 10, 11, 12, 20, 21, 22, 30, 31, 32)
                    sNomCampo = Choose(lP, "No aplica", "Aplicación a Ingresos", "Devolución de Ingresos", "Ingresos no Acumulables", "Aplicación a Gastos", "Devolución de Gastos", "Gastos no Deducibles", "Aplicación a Costos", "Devolución de Costos", "Costos no Deducibles")
                    '
                    Dim drwTS As DataRow = dstCnfg.Tables(sNomTabla).Rows.Find(iP)
                    If drwTS Is Nothing Then
                        sSQL = "INSERT INTO " & sNomTabla & "(IdTipoDetermina, Tipo_Determina)"
                        sSQL = sSQL & " VALUES (" & iP & ", '" & sNomCampo & "')"
                        cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                        cmdCnfg.ExecuteNonQuery()
                    End If
                Next lP
            End If
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            Err.Clear()
            '
            dVerAct = 1.71
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el archivo de las Operaciones con Terceros
            ' ----------------------------------------------
            '   Campos:
            '       IVA_Total                       Para el Paso 1.72
            ' ----------------------------------------------
            sMsg = "Error al verificar la tabla de las Operaciones con Terceros. Paso 1.72"
            ' SAT_Operaciones_Terceros gets IVA_Total here.
            sNomTabla = "SAT_Operaciones_Terceros"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMovOpT = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.72
            ' ---------------------------------
            sNomCampo = "IVA_Total"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' No UPDATE follows, so rows that existed before the step have no value in
                ' IVA_Total.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD IVA_Total DOUBLE"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.72
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de Cuentas
            ' ----------------------------------------------
            '   Campos:
            '       VerCodAgrup                 Para el Paso 1.73
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.73"
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCta = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.73
            ' ---------------------------------
            sNomCampo = "VerCodAgrup"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' VerCodAgrup starts at 1 in every row; step 1.731 picks out rows with a value
                ' below 3.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD VerCodAgrup INTEGER"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = 1"
                ' This 1 is what makes existing accounts eligible for step 1.731 right after.
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.73
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()
            '
            ' -------------------------------
            ' Actualizamos los Códigos Agrupadores a formato de texto, para evitar las secuencia numéricas
            ' -------------------------------
            '   Campos:
            '       CodAgrup                    Para el Paso 1.731
            ' -------------------------------
            sMsg = "Error al verificar el Catálogo de Cuentas. Paso 1.731"
            ' Processes accounts that have a CodAgrup and a VerCodAgrup that is Null or below 3.
            sNomTabla = "Catalogo_Cuentas"
            ' Only the columns needed are selected, with IdCta as the key, so the CommandBuilder
            ' can produce an UPDATE for each edited row.
            sSQL = "SELECT IdCta, NumCta, NomCta, IdSubCtaDe, SubCtaDe, VerCodAgrup, CodAgrup FROM " & sNomTabla &
                " WHERE (Not IsNull(CodAgrup) AND (IsNull(VerCodAgrup) OR VerCodAgrup < 3))"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            ' Rows are written one by one in the loop, so a failure part way leaves earlier rows
            ' already marked.
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' The rows are edited while the collection is walked; only their values change and
            ' none is added or removed, so the For Each can go on.
            For Each drwCta As DataRow In dstCnfg.Tables(sNomTabla).Rows
                ' Shows the account being processed so a long pass over the catalog shows
                ' progress.
                frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v 1.75 --> NumCta: " & drwCta("NumCta")
                Application.DoEvents()

                Dim sCod As String = ""
                ' Only the account numbered 213-00-000 gets a new CodAgrup, "213"; other rows are
                ' only marked.
                If drwCta("NumCta") = "213-00-000" Then
                    sCod = "213"
                Else
                    Dim dAgrup As Double = 0
                    If IsNumeric(drwCta.Item("CodAgrup")) Then
                        dAgrup = drwCta.Item("CodAgrup")
                    End If
                End If

                ' A builder is attached to adpCnfg on each pass so that Update has a command for
                ' the edited row.
                Dim cmbTmp As New OleDbCommandBuilder(adpCnfg)
                drwCta.BeginEdit()
                '
                If sCod <> "" Then
                    ' The WHERE already excludes Null CodAgrup; the test also keeps an unchanged
                    ' value from being written again.
                    If Not IsDBNull(drwCta.Item("CodAgrup")) Then
                        If drwCta.Item("CodAgrup") <> sCod Then
                            drwCta.Item("CodAgrup") = sCod
                        End If
                    End If
                End If
                ' VerCodAgrup becomes 4 on every processed row, which is outside the selection
                ' (Null or below 3), so a later run does not process the row again.
                drwCta.Item("VerCodAgrup") = 4
                drwCta.EndEdit()
                ' Each row is written and accepted before the next.
                adpCnfg.Update(dstCnfg, "Catalogo_Cuentas")
                dstCnfg.AcceptChanges()
            Next drwCta
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            dVerAct = 1.731
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de cuentas del SAT
            ' ----------------------------------------------
            '   Campos:
            '       NombreCuenta                        Para el Paso 1.76
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catalogo de cuentas del SAT. Paso 1.76"
            ' Catalogo_SAT may hold one account name that this step changes.
            sNomTabla = "Catalogo_SAT"
            ' Checks whether the row exists before running the UPDATE.
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (CodAgrup = '401.06' AND NombreCuenta = 'Ventas y/o servicios gravados realizados en zona fronteriza norte de contado')"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.76
            ' ---------------------------------
            bExiste = (dstCnfg.Tables("Catalogo_SAT").Rows.Count > 0)
            ' The count is taken before disposal; the UPDATE below changes only rows that still
            ' have the old name.
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            If bExiste Then
                ' Only CodAgrup 401.06 rows with exactly that name are changed.
                sSQL = "UPDATE " & sNomTabla & " SET NombreCuenta = 'Ventas y/o servicios gravados realizados en zona fronteriza norte a crédito'"
                sSQL = sSQL & " WHERE (CodAgrup = '401.06' AND NombreCuenta = 'Ventas y/o servicios gravados realizados en zona fronteriza norte de contado')"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.76
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de Cuentas
            ' ----------------------------------------------
            '   Campos:
            '       NomCta                              Para el Paso 1.77
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catalogo de cuentas del SAT. Paso 1.77"
            ' Same rename in the company's own catalog, on NomCta.
            sNomTabla = "Catalogo_Cuentas"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (CodAgrup = '401.06' AND NomCta = 'Ventas y/o servicios gravados realizados en zona fronteriza norte de contado')"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.77
            ' ---------------------------------
            bExiste = (dstCnfg.Tables(sNomTabla).Rows.Count > 0)
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' Changes only rows that still hold the old name, so a second run changes nothing.
            If bExiste Then
                sSQL = "UPDATE " & sNomTabla & " SET NomCta = 'Ventas y/o servicios gravados realizados en zona fronteriza norte a crédito'"
                sSQL = sSQL & " WHERE (CodAgrup = '401.06' AND NomCta = 'Ventas y/o servicios gravados realizados en zona fronteriza norte de contado')"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            Err.Clear()
            '
            dVerAct = 1.77
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de cuentas del SAT
            ' ----------------------------------------------
            '   Campos:
            '       IdCtaSAT                            Para el Paso 1.78
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catalogo de cuentas del SAT. Paso 1.78"
            ' Catalogo_SATv120 takes a copy of Catalogo_SAT before step 1.79 may drop and rebuild
            ' it, so this step must come first.
            sNomTabla = "Catalogo_SATv120"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdCtaSAT = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            ' Resume Next is set before Fill, where a missing table fails.
            On Error Resume Next
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.78
            ' ---------------------------------
            sNomCampo = "IdCtaSAT"
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' SELECT INTO is a Jet make-table query: it creates Catalogo_SATv120 with
                ' Catalogo_SAT's columns and copies its rows in one statement.
                sSQL = "SELECT * INTO " & sNomTabla & " FROM Catalogo_SAT"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.78
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar el Catalogo de cuentas del SAT
            ' ----------------------------------------------
            '   Campos:
            '       CodAgrupAnt                         Para el Paso 1.79
            ' ----------------------------------------------
            sMsg = "Error al verificar el Catalogo de cuentas del SAT. Paso 1.79"
            sNomTabla = "Catalogo_SAT"
            ' Ordering by Version puts the lowest Version in the first row.
            sSQL = "SELECT * FROM " & sNomTabla & " ORDER BY Version, CodAgrup"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.79
            ' ---------------------------------
            bExiste = (dstCnfg.Tables("Catalogo_SAT").Rows.Count <= 0)
            ' An empty table counts as needing a rebuild; otherwise the first row decides.
            If Not bExiste Then
                drwCnfg = dstCnfg.Tables("Catalogo_SAT").Rows(0)
                ' Example: versions 1.1 and 1.3 give a first row of 1.1, below 1.3, so the catalog
                ' is rebuilt; a table whose rows all have 1.3 is kept.
                bExiste = (drwCnfg("Version") < 1.3)
            End If
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            If bExiste Then
                ' Drops the catalog with its rows; step 1.78 has already kept a copy in
                ' Catalogo_SATv120.
                sSQL = "DROP TABLE " & sNomTabla
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()

                ' Same layout as the rebuild in step 1.10.
                sSQL = "CREATE TABLE " & sNomTabla & " " &
                "(" &
                "IdCtaSAT COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                "Version DOUBLE, " &
                "Nivel INTEGER, " &
                "CodAgrup TEXT(10), " &
                "TipoCuenta TEXT(200), " &
                "NombreCuenta TEXT(200), " &
                "CodAgrupAnt TEXT(10)" &
                ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()

                ' As in step 1.10, a True result is treated as failure and jumps to the handler.
                If pfrSAT_CatalogoCuentas_130() Then
                    GoTo ErrTag
                End If
            End If
            Err.Clear()
            '
            dVerAct = 1.79
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

        End If

        ' Fourth group, for databases recorded below 2.
        If dVersion < 2 Then

            ' ------------------------------------------------
            '   Código de Agrupación de Cuentas
            ' ------------------------------------------------
            '        --- Paso 1.80
            ' ------------------------------------------------
            '       Modifica los Códigos Agrupadores de las Cuentas 401.06
            ' ------------------------------------------------
            sMsg = "Error al verificar el Catalogo de cuentas del SAT. Paso 1.80"
            Dim bCambio As Boolean = False
            ' dVerAct becomes 1.8 only when this call returns True. Otherwise it keeps its earlier
            ' value, which is 0 when dVersion is between 1.8 and 2. bCambio is passed in, and its
            ' value is not read afterwards in this function.
            If pfrCC_CambiarCodAgrupCtasZonaFront(bCambio) Then
                dVerAct = 1.8
            End If
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Actualizar la Empresa
            ' ----------------------------------------------
            '   Campos:
            '       ValidarEducacion                    Para el Paso 1.81
            '       ValidarMateria
            ' ----------------------------------------------
            sMsg = "Error al verificar la Empresa. Paso 1.81"
            ' Checks Empresa for ValidarEducacion, which is added together with ValidarMateria.
            sNomTabla = "Empresa"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdEmpresa = 0)"
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            ' ---------------------------------
            '   Paso 1.81
            ' ---------------------------------
            sNomCampo = "ValidarEducacion"
            On Error Resume Next
            sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' ValidarEducacion is TEXT(128) and ValidarMateria TEXT(16); both are set to an
                ' empty string in every row.
                sSQL = "ALTER TABLE " & sNomTabla & " ADD " & sNomCampo & " TEXT(128), ValidarMateria TEXT(16)"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
                '
                sSQL = "UPDATE " & sNomTabla & " SET " & sNomCampo & " = '', ValidarMateria = ''"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.81
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

            ' ----------------------------------------------
            ' Verificar los datos de Verificación Mensual de Saldos
            ' ----------------------------------------------
            sMsg = "Error al verificar los datos de Verificación Mensual de Saldos. Paso 1.82"
            ' Catalogo_Saldo_Mes may be absent, so the adapter and Fill are inside Resume Next.
            sNomTabla = "Catalogo_Saldo_Mes"
            sSQL = "SELECT * FROM " & sNomTabla & " WHERE (IdMes = -1)"
            On Error Resume Next
            adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
            adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adpCnfg.Fill(dstCnfg, sNomTabla)
            '       IdMes                        Para el Paso 1.82
            sNomCampo = "IdMes"
            ' Preset to "-" so the comparison below does not depend on the step before.
            sVer = "-"
            ' Tables(name) returns Nothing for an unknown name, so this test avoids reading
            ' Columns on a table that Fill never created.
            If Not dstCnfg.Tables(sNomTabla) Is Nothing Then
                sVer = dstCnfg.Tables(sNomTabla).Columns(sNomCampo).ColumnName
                If sNomCampo = sVer Then

                End If
            End If
            On Error GoTo ErrTag
            '
            adpCnfg.Dispose()
            dstCnfg.Dispose()
            ' ---------------------------------
            If sNomCampo <> sVer Then
                ' Created with an AutoNumber key and the totals and counts for each month.
                sSQL = "CREATE TABLE Catalogo_Saldo_Mes " &
                        "(IdMes COUNTER CONSTRAINT indiceprim PRIMARY KEY, Ejercicio INTEGER, Mes INTEGER, UltimaAct DATE, " &
                        "TDebePoliza DOUBLE, THaberPoliza DOUBLE, " & "TDebeSaldos DOUBLE, THaberSaldos DOUBLE, " & "TMovPoliza DOUBLE, TMovSaldos DOUBLE, " &
                        "CMovPoliza INTEGER, CMovSaldos INTEGER" &
                    ")"
                cmdCnfg = New OleDbCommand(sSQL, cnnEMA)
                cmdCnfg.ExecuteNonQuery()
            End If
            Err.Clear()
            '
            dVerAct = 1.82
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(dVerAct, "0.00")
            Application.DoEvents()

        End If

        ' ---------------------------------
        ' Actualiza el DatosGenerales
        ' ---------------------------------
        sSQL = "SELECT * FROM DatosGenerales"
        ' A new adapter and a new DataSet are used here, so none of the step tables in dstCnfg is
        ' involved.
        adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
        adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
        ' Replaces the DataSet used by the steps.
        dstCnfg = New DataSet
        adpCnfg.Fill(dstCnfg, "DatosGenerales")
        ' The builder creates the UPDATE that writes the edited DatosGenerales row.
        cmbCnfg = New OleDbCommandBuilder(adpCnfg)
        ' Looks up the row whose key is 1. If there is none, drwCnfg is Nothing and the next line
        ' raises, which sends control to ErrTag.
        drwCnfg = dstCnfg.Tables("DatosGenerales").Rows.Find(1)
        ' Actualiza is only ever raised: if the row holds 1.6 and dVerAct ends at 1.59, it keeps
        ' 1.6 and UltimaActualizacion is not touched.
        If drwCnfg.Item("Actualiza") < dVerAct Then
            drwCnfg.Item("Actualiza") = dVerAct
            drwCnfg.Item("UltimaActualizacion") = Now
        End If
        ' EnEvento is set to "N" on every run, even when no version change is written.
        drwCnfg.Item("EnEvento") = "N"
        ' Only this row is changed, so Update sends a single UPDATE.
        adpCnfg.Update(dstCnfg, "DatosGenerales")
        '
        dstCnfg.AcceptChanges()
        ' The normal path returns False here and never enters the handler below.
        Return False
' Reached through a raised error or through the explicit GoTo after a catalog load reports
' failure.
ErrTag:
        ' When Err.Number is 0, as can happen after an explicit GoTo, no message is shown and
        ' control goes straight to the bookkeeping below.
        If Err.Number <> 0 Then
            ' The message shows the label of the failing step followed by the error number and
            ' description.
            sMsg = sMsg & vbNewLine & "Error # " & Err.Number & "; " & Err.Description
            MsgBox(sMsg, vbOKOnly + vbCritical, "Actualización de base de datos de la empresa")
            ' The function still ends with Return True below, so the caller gets True after any
            ' entry to the handler.
            pfrEMA_Actualiza = False
            ' Resume ErrFin clears the error state and continues at the label, so the code below
            ' runs outside the handler.
            Resume ErrFin
            Resume
ErrFin:
        End If
        '
        ' ---------------------------------
        ' Actualiza el DatosGenerales
        ' ---------------------------------
        On Error Resume Next
        ' Closes the external catalog connection in case a load failed while it was open; Close on
        ' a connection that is already closed, or was never opened, does not raise.
        If Not cnxCnfg Is Nothing Then cnxCnfg.Close()
        ' Repeats the DatosGenerales update under Resume Next, so a new error here cannot enter
        ' the handler again. dVerAct holds the last step that finished, so partial progress is
        ' recorded.
        sSQL = "Select * FROM DatosGenerales"
        adpCnfg = New OleDbDataAdapter(sSQL, cnnEMA)
        adpCnfg.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dstCnfg = New DataSet
        adpCnfg.Fill(dstCnfg, "DatosGenerales")
        cmbCnfg = New OleDbCommandBuilder(adpCnfg)
        ' If row 1 is absent, the lines below fail silently and nothing is written.
        drwCnfg = dstCnfg.Tables("DatosGenerales").Rows.Find(1)
        ' Same rule as the normal path: Actualiza is raised only when dVerAct is higher.
        If drwCnfg.Item("Actualiza") < dVerAct Then
            drwCnfg.Item("Actualiza") = dVerAct
            drwCnfg.Item("UltimaActualizacion") = Now
        End If
        drwCnfg.Item("EnEvento") = "N"
        adpCnfg.Update(dstCnfg, "DatosGenerales")
        dstCnfg.AcceptChanges()
        '
        Return True
    End Function


End Module

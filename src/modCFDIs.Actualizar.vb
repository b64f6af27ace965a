' Upgrades the schema of the company's CFDI database, reached through cnnCFDIs, in numbered steps
' 1.01 to 1.17 that run when dVersion is below 1.2. Each step reads the live schema by filling a
' DataSet with MissingSchemaAction.AddWithKey and checking a column's name or MaxLength. It issues
' ALTER TABLE or CREATE TABLE only when that column is missing or too short, so a database that
' already has a change is left as it is. After each step, n takes the step number and the status
' strip text is refreshed. On success and on failure alike, the DatosGenerales row with key 1 has
' Actualiza raised to n and EnEvento reset to "N". The function returns False on success and True
' when a step failed.
Imports System.Data.OleDb
Imports ACE.ACEtimbrador
Imports ACE.SAT.CFDI40
Imports Newtonsoft.Json.Linq
Imports System.Web.Services.Description

Partial Module modCFDIs

    ''' <summary>
    ''' dVersion is the version stored before this run. Apart from the outer check, only the
    ''' UltimaActualizacion reset tests it again. With dVersion 1.15, for example, every step from
    ''' 1.01 to 1.17 is checked again, but the 1.13 reset is skipped.
    ''' </summary>
    Function pfrCFDI_Actualiza(dVersion As Double) As Boolean

        ' Holds the number of the last finished step and is written to DatosGenerales.Actualiza on
        ' both exit paths. It stays 0 when dVersion is 1.2 or more, because then no step runs.
        Dim n As Double
        ' Mensaje2 is reassigned before each step so the error handler can report which step
        ' failed. Campo holds the expected column name and CampoV the name actually found, and the
        ' two are compared to decide whether a table or column must be created.
        Dim Mensaje2, Tabla, SQL, Campo, CampoV As String
        Dim x As Integer
        Dim bActualizo As Boolean

        ' Any unexpected error jumps to the handler, which shows Mensaje2 and ends through the
        ' exit path. Steps that may find a table or column missing switch to Resume Next for just
        ' those lines.
        On Error GoTo pErr_pfrCFDI_Actualiza

        Mensaje2 = "Error al actualizar los datos de los CFDIs de la empresa actual"
        SQL = ""
        Tabla = ""
        Campo = ""
        CampoV = ""
        x = 0

        bActualizo = False

        'Actualiza Version
        Dim MyAdapter As OleDbDataAdapter = New OleDbDataAdapter()
        Dim MyDataSet As DataSet = New DataSet()
        Dim MyCmd As OleDbCommand = New OleDbCommand
        Dim MyDataRow As DataRow

        'Prepara Archivo

        If dVersion < 1.2 Then
            Mensaje2 = "Error al verificar los Movimientos de los CFDI asignados a la Póliza. Paso 1.01"
            Tabla = "CFDIs"
            ' Only the column schema of this result is used, not its rows. The filter keeps the
            ' fetch small.
            SQL = "SELECT * FROM " & Tabla & " WHERE (IdXML = 0)"
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            ' AddWithKey makes Fill load key and column metadata, including MaxLength for text
            ' columns. Without it MaxLength would not reflect the real field size, and Rows.Find
            ' would have no primary key to search.
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            Campo = "Tipo_CFDI"
            ' MaxLength is the declared text size of the field. For example, a Tipo_CFDI declared
            ' TEXT(30) gives 30, which is below 50, so the column is widened.
            x = MyDataSet.Tables(Tabla).Columns(Campo).MaxLength
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            If x < 50 Then
                SQL = "ALTER TABLE " & Tabla & " ALTER COLUMN Tipo_CFDI TEXT(50)"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If
            ' Clears any error left by this step so that it does not affect the next one.
            Err.Clear()
            n = 1.01

            ' Shows the step just finished, and DoEvents lets the form repaint while the long
            ' upgrade runs on the UI thread.
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar los Movimientos de los CFDI asignados a la Póliza. Paso 1.02"
            Tabla = "CFDIs"
            SQL = "SELECT * FROM " & Tabla & " WHERE (IdXML = 0)"
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            Campo = "Moneda"
            x = MyDataSet.Tables(Tabla).Columns(Campo).MaxLength
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            ' Widens Moneda only when it is shorter than 15. A column that is already 15 or wider
            ' is left alone.
            If x < 15 Then
                SQL = "ALTER TABLE " & Tabla & " ALTER COLUMN Moneda TEXT(15)"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If
            Err.Clear()
            n = 1.02
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar las configuraciones de los CFIDs. Paso 1.03"
            Tabla = "EM_Config"
            SQL = "SELECT * FROM " & Tabla & " WHERE (EM_Config = '-')"
            ' EM_Config may not exist yet, so Fill and the column lookup are allowed to fail. When
            ' they fail, CampoV keeps its value from initialisation (an empty string), which
            ' differs from Campo and triggers CREATE TABLE.
            On Error Resume Next
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            Campo = "EM_Config"
            CampoV = MyDataSet.Tables(Tabla).Columns(Campo).ColumnName
            On Error GoTo pErr_pfrCFDI_Actualiza
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            If Campo <> CampoV Then
                ' Creates a key/value settings table. pfrCFDI_EM_Config and
                ' pfrCFDI_EM_Config_Guardar read and write it in step 1.05.
                SQL = "CREATE TABLE EM_Config (EM_Config TEXT(10) CONSTRAINT indiceprim PRIMARY KEY, " &
                                                "EM_CValor TEXT(5))"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If
            Err.Clear()
            n = 1.03
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar los Movimientos de los CFDI asignados a la Póliza. Paso 1.04"
            Tabla = "CFDIs"
            SQL = "SELECT * FROM " & Tabla & " WHERE (IdXML = 0)"
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            Campo = "Emisor"
            ' If Emisor is missing, Columns returns Nothing and reading ColumnName fails. The
            ' error is skipped, and CampoV keeps the different name left by step 1.03, so the
            ' columns are added.
            On Error Resume Next
            CampoV = MyDataSet.Tables(Tabla).Columns(Campo).ColumnName
            On Error GoTo pErr_pfrCFDI_Actualiza
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            If Campo <> CampoV Then
                ' Adds all six columns in one statement, so the presence of Emisor stands for the
                ' whole set in later runs.
                SQL = "ALTER TABLE " & Tabla & " ADD " &
                      "Emisor TEXT(200), " &
                      "Receptor TEXT(200), " &
                      "Trasladados TEXT(200), " &
                      "Retenciones TEXT(200), " &
                      "Cancelado LOGICAL, " &
                      "Estado INTEGER"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()

                ' Fills the new columns from the stored XML. A True result is treated as failure:
                ' the jump reaches the handler, and control then continues to the exit path, which
                ' returns True.
                If pfrCFDI_VerifDatosXML() Then GoTo pErr_pfrCFDI_Actualiza
            Else
                Mensaje2 = "Error al verificar los Movimientos de los CFDI asignados a la Póliza. Paso 1.04"
                Tabla = "CFDIs"
                ' The columns already exist here. This query looks for rows that were left partly
                ' filled, so they can be completed.
                SQL = "SELECT * FROM " & Tabla & " WHERE " &
                                                "(Emisor Is Null OR " &
                                                "Receptor Is Null OR " &
                                                "Trasladados Is Null OR " &
                                                "Retenciones Is Null OR " &
                                                "Cancelado Is Null OR " &
                                                "Estado Is Null)"
                MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
                MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
                MyAdapter.Fill(MyDataSet, Tabla)
                ' Calls pfrCFDI_VerifDatosXML only when at least one row has a Null in any of the
                ' six columns. The dataset is disposed on both branches before moving on.
                If MyDataSet.Tables("CFDIs").Rows.Count > 0 Then
                    MyAdapter.Dispose()
                    MyDataSet.Dispose()
                    If pfrCFDI_VerifDatosXML() Then GoTo pErr_pfrCFDI_Actualiza
                Else
                    MyAdapter.Dispose()
                    MyDataSet.Dispose()
                End If
            End If
            Err.Clear()
            n = 1.04
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar los tipos de estado de los CFIDs. Paso 1.05"
            Tabla = "CFDIs_Estados"
            SQL = "SELECT * FROM " & Tabla & " WHERE (IdTipo = 0)"
            On Error Resume Next
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            Campo = "IdTipo"
            CampoV = MyDataSet.Tables(Tabla).Columns(Campo).ColumnName
            On Error GoTo pErr_pfrCFDI_Actualiza
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            ' When CFDIs_Estados is missing, CampoV still holds "Emisor" from step 1.04 (or an
            ' older value), which never equals "IdTipo", so the table is created.
            If Campo <> CampoV Then
                SQL = "CREATE TABLE CFDIs_Estados (IdTipo INTEGER CONSTRAINT indiceprim PRIMARY KEY, Operacion TEXT(60))"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
                ' SQL is reused here as a flag: the text "CFDIs_Estados_Cargar" tells the code
                ' after this If to load the fixed list of states.
                SQL = "CFDIs_Estados_Cargar"
            Else
                ' The table exists, so the "CFDIs_Edos" setting decides whether its contents are
                ' current. Any value other than "v1.00", including an absent setting, causes a
                ' full reload.
                SQL = pfrCFDI_EM_Config("CFDIs_Edos")
                If SQL <> "v1.00" Then
                    ' Deletes every row first so the fixed list below replaces whatever was stored
                    ' before.
                    SQL = "DELETE * FROM CFDIs_Estados"
                    MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                    MyCmd.ExecuteNonQuery()
                    SQL = "CFDIs_Estados_Cargar"
                End If
            End If
            Err.Clear()
            If SQL = "CFDIs_Estados_Cargar" Then
                Mensaje2 = "Error al verificar los tipos de estado de los CFIDs. Paso 1.05a"
                SQL = "SELECT * FROM CFDIs_Estados"
                ' Uses a fresh DataSet so the Fill creates CFDIs_Estados with its IdTipo primary
                ' key, which Rows.Find below depends on.
                MyDataSet = New DataSet()
                MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
                MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
                MyAdapter.Fill(MyDataSet, Tabla)
                ' The loop runs 13 times but only cases 1 to 8 assign values. For Alt 9 to 13,
                ' IdTipo stays 0 and Find locates the row added by Alt 1, so nothing further is
                ' inserted.
                For Alt = 1 To 13 Step 1
                    Mensaje2 = "Error al verificar los tipos de estado de los CFIDs. Paso 1.05a" & Alt
                    ' A Dim with an initializer inside the loop runs again on each pass, so IdTipo
                    ' and Operacion start at 0 and "" every time.
                    Dim IdTipo As Integer = 0
                    Dim Operacion As String = ""
                    Select Case Alt
                        Case 1
                            IdTipo = 0
                            Operacion = "Sin movimientos"
                        Case 2
                            IdTipo = 1
                            Operacion = "Cargado en Póliza de Diario"
                        Case 3
                            IdTipo = 2
                            Operacion = "Cargado en Póliza de Egresos"
                        Case 4
                            IdTipo = 3
                            Operacion = "Cargado en Póliza de Ingresos"

                        Case 5
                            ' Ids 12 to 15 stand for combinations of the single-ledger states 1, 2
                            ' and 3. For example, 12 means posted in both the Diario and Egresos
                            ' ledgers.
                            IdTipo = 12
                            Operacion = "Cargado en Póliza de Diario y Egresos"
                        Case 6
                            IdTipo = 13
                            Operacion = "Cargado en Póliza de Diario e Ingresos"
                        Case 7
                            IdTipo = 14
                            Operacion = "Cargado en Póliza de Egresos e Ingresos"

                        Case 8
                            IdTipo = 15
                            Operacion = "Cargado en Póliza de Diario, Egresos e Ingresos"

                    End Select
                    ' Find searches by the primary key loaded through AddWithKey. An existing
                    ' IdTipo is skipped, so rows are never duplicated.
                    MyDataRow = MyDataSet.Tables("CFDIs_Estados").Rows.Find(IdTipo)
                    If MyDataRow Is Nothing Then
                        ' The command builder creates the INSERT command that Update uses for the
                        ' new row.
                        Dim MyCommandBuilder As OleDbCommandBuilder = New OleDbCommandBuilder(MyAdapter)
                        MyDataRow = MyDataSet.Tables("CFDIs_Estados").NewRow()
                        MyDataRow.BeginEdit()
                        MyDataRow("IdTipo") = IdTipo
                        MyDataRow("Operacion") = Operacion
                        MyDataRow.EndEdit()
                        MyDataSet.Tables(Tabla).Rows.Add(MyDataRow)
                        ' Each new row is saved right away, so a failure later in the loop keeps
                        ' the rows already inserted.
                        MyAdapter.Update(MyDataSet, "CFDIs_Estados")
                        MyDataSet.AcceptChanges()
                    End If
                Next
                ' Records the list version, so later runs skip the delete-and-reload unless this
                ' marker changes.
                pfrCFDI_EM_Config_Guardar("CFDIs_Edos", "v1.00")
            End If
            n = 1.05
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar los tipos de estado de los CFIDs. Paso 1.06"
            Tabla = "CFDIs"
            SQL = "SELECT * FROM " & Tabla & " WHERE (IdXML = 0)"
            On Error Resume Next
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            Campo = "Serie"
            ' Before the lookup, CampoV holds the previous step's "IdTipo" (or an older name). If
            ' the Serie lookup fails, that value stays, which differs from "Serie", so the three
            ' columns are added.
            CampoV = MyDataSet.Tables(Tabla).Columns(Campo).ColumnName
            On Error GoTo pErr_pfrCFDI_Actualiza
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            If Campo <> CampoV Then
                SQL = "ALTER TABLE " & Tabla & " ADD " &
                                               "Serie TEXT(15), " &
                                               "NumFact TEXT(25), " &
                                               "MetodoPago TEXT(15)"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If
            Err.Clear()
            n = 1.06
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar los Movimientos de los CFDI asignados a la Póliza. Paso 1.07"
            Tabla = "CFDIs"
            SQL = "SELECT * FROM " & Tabla & " WHERE (IdXML = 0)"
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            Campo = "NumFact"
            x = MyDataSet.Tables(Tabla).Columns(Campo).MaxLength
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            ' Step 1.06 already creates NumFact as TEXT(25). This step widens older NumFact
            ' columns that were created shorter.
            If x < 25 Then
                SQL = "ALTER TABLE " & Tabla & " ALTER COLUMN NumFact TEXT(25)"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If
            Err.Clear()
            n = 1.07
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar el acumulado de pagos de CFIDs. Paso 1.08"
            Tabla = "CFDIs_Pago"
            SQL = "SELECT * FROM " & Tabla & " WHERE (IdMov = 0)"
            On Error Resume Next
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            ' "-" is a reset value that can never match a column name. It ensures a failed lookup
            ' always leads to CREATE TABLE.
            CampoV = "-"
            Campo = "IdMov"
            CampoV = MyDataSet.Tables(Tabla).Columns(Campo).ColumnName
            On Error GoTo pErr_pfrCFDI_Actualiza
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            If Campo <> CampoV Then
                ' COUNTER is an auto-numbered long integer, so IdMov is assigned by the database
                ' on insert.
                SQL = "CREATE TABLE CFDIs_Pago (IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                      "IdXML LONG, MontoPago DOUBLE, Moneda TEXT(15), TipCamb DOUBLE)"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If
            Err.Clear()
            n = 1.08
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar los CFIDs relacionados con los pagos. Paso 1.09"
            Tabla = "CFDIs_Pagos"
            SQL = "SELECT * FROM " & Tabla & " WHERE (IdMov = 0)"
            On Error Resume Next
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            CampoV = "-"
            Campo = "IdMov"
            CampoV = MyDataSet.Tables(Tabla).Columns(Campo).ColumnName
            On Error GoTo pErr_pfrCFDI_Actualiza
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            If Campo <> CampoV Then
                SQL = "CREATE TABLE CFDIs_Pagos (IdMov COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
                      "IdXML_Pago LONG, " &
                      "IdXML_Origen LONG, " &
                      "UUID_Pago TEXT(50), " &
                      "MontoPago DOUBLE, " &
                      "Moneda TEXT(15), " &
                      "TipCamb DOUBLE)"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If
            Err.Clear()
            n = 1.09
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar los CFIDs relacionados con los pagos. Paso 1.10"
            Tabla = "CFDIs_Pago"
            SQL = "SELECT * FROM " & Tabla & " WHERE (IdMov = 0)"
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            CampoV = "-"
            ' Unlike the probes that create a table, this one lets Fill fail without Resume Next,
            ' because CFDIs_Pago was ensured to exist in step 1.08.
            Campo = "Trasladados"
            On Error Resume Next
            CampoV = MyDataSet.Tables(Tabla).Columns(Campo).ColumnName
            On Error GoTo pErr_pfrCFDI_Actualiza
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            If Campo <> CampoV Then
                SQL = "ALTER TABLE " & Tabla & " ADD Trasladados TEXT(200), Retenciones TEXT(200)"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If
            Err.Clear()
            n = 1.1
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar los CFIDs relacionados con los pagos. Paso 1.11"
            Tabla = "CFDIs_Pagos"
            SQL = "SELECT * FROM " & Tabla & " WHERE (IdMov = 0)"
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            On Error Resume Next
            CampoV = "-"
            Campo = "Trasladados"
            CampoV = MyDataSet.Tables(Tabla).Columns(Campo).ColumnName
            On Error GoTo pErr_pfrCFDI_Actualiza
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            If Campo <> CampoV Then
                ' Step 1.11 applies the same column addition to CFDIs_Pagos that step 1.10 applied
                ' to CFDIs_Pago.
                SQL = "ALTER TABLE " & Tabla & " ADD Trasladados TEXT(200), Retenciones TEXT(200)"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If
            Err.Clear()
            n = 1.11
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar los Movimientos de los CFDI asignados a la Póliza. Paso 1.12"
            Tabla = "CFDIs"
            SQL = "SELECT * FROM " & Tabla & " WHERE (IdXML = 0)"
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            Campo = "UltimaActualizacion"
            On Error Resume Next
            CampoV = "-"
            CampoV = MyDataSet.Tables(Tabla).Columns(Campo).ColumnName
            On Error GoTo pErr_pfrCFDI_Actualiza
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            If Campo <> CampoV Then
                ' The new column starts out Null for every existing row.
                SQL = "ALTER TABLE " & Tabla & " ADD COLUMN UltimaActualizacion DATE"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If
            Err.Clear()
            n = 1.12
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            ' This is the only step gated by the exact stored version. It runs for a dVersion of
            ' 1.12 or below and is skipped for 1.13 to 1.19, so the stamps are cleared only once.
            If dVersion < 1.13 Then
                Tabla = "CFDIs"
                SQL = "UPDATE " & Tabla & " SET " &
                      "UltimaActualizacion = Null"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If

            Err.Clear()
            n = 1.13
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar los Movimientos de los CFDI asignados a la Póliza. Paso 1.14"
            Tabla = "CFDIs"
            SQL = "SELECT * FROM " & Tabla & " WHERE (IdXML = 0)"
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            Campo = "Duplicado"
            On Error Resume Next
            CampoV = "-"
            CampoV = MyDataSet.Tables(Tabla).Columns(Campo).ColumnName
            On Error GoTo pErr_pfrCFDI_Actualiza
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            If Campo <> CampoV Then
                ' The column name comes from Campo, so the added column always has the same name
                ' as the one the probe looked for.
                SQL = $"ALTER TABLE {Tabla} ADD COLUMN {Campo} LOGICAL"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
                ' Existing rows would otherwise hold Null in the new LOGICAL column. Setting it to
                ' 0 gives every row False.
                SQL = $"UPDATE {Tabla} SET {Campo} = 0"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If
            Err.Clear()
            n = 1.14
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar las solicitudes de descarga de los CFIDs. Paso 1.15"
            Tabla = "CFDIs_SolicitudDescarga"
            ' idSolicitud is a text key, so this probe compares it with an empty string rather
            ' than with 0.
            SQL = "SELECT * FROM " & Tabla & " WHERE (idSolicitud = '')"
            On Error Resume Next
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            CampoV = "-"
            Campo = "idSolicitud"
            CampoV = MyDataSet.Tables(Tabla).Columns(Campo).ColumnName
            On Error GoTo pErr_pfrCFDI_Actualiza
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            If Campo <> CampoV Then
                ' idSolicitud is the text primary key, so inserting the same request id twice is
                ' rejected.
                SQL = "CREATE TABLE CFDIs_SolicitudDescarga (idSolicitud TEXT(40) CONSTRAINT indiceprim PRIMARY KEY, " &
                      "rfcSolicitante TEXT(13), " &
                      "solicitaEmitidos LOGICAL, " &
                      "ejercicio TEXT(4), " &
                      "mes TEXT(2), " &
                      "fechaSolicitud DATE, " &
                      "fechaInicio DATE, " &
                      "fechaFinal DATE, " &
                      "nuevaVerificacion DATE, " &
                      "idPaquete TEXT(40), " &
                      "fechaVerificacion DATE, " &
                      "archivoDescarga TEXT(250), " &
                      "descargado LOGICAL, " &
                      "descompactado LOGICAL, " &
                      "VSD_Mensaje TEXT(50), " &
                      "VSD_EstadoSolicitud TEXT(5), " &
                      "VSD_CodEstatus TEXT(5), " &
                      "VSD_CodigoEstadoSolicitud TEXT(5), " &
                      "VSD_NumeroCFDIs TEXT(5)" &
                      ")"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If
            Err.Clear()
            n = 1.15
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar las solicitudes de descarga de los CFIDs. Paso 1.16"
            Tabla = "CFDIs_SolicitudDescarga"
            SQL = "SELECT * FROM " & Tabla & " WHERE (idSolicitud = '')"
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            Campo = "archivoDescarga"
            x = MyDataSet.Tables(Tabla).Columns(Campo).MaxLength
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            ' Widens archivoDescarga when an older table declared it shorter than 250, for example
            ' TEXT(100).
            If x < 250 Then
                SQL = "ALTER TABLE " & Tabla & " ALTER COLUMN archivoDescarga TEXT(250)"
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If
            Err.Clear()
            n = 1.16
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa datos CFDIs v " & Format(n, "0.00")
            Application.DoEvents()

            Mensaje2 = "Error al verificar los Certificados de Sello Digital de la Empresa. Paso 1.17"
            Tabla = "EM_CSD"
            SQL = "SELECT * FROM " & Tabla & " WHERE (IdCSD = 0)"
            On Error Resume Next
            MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
            MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            MyAdapter.Fill(MyDataSet, Tabla)
            Campo = "IdCSD"
            ' CampoV still holds "idSolicitud" from step 1.15, which never equals "IdCSD", so a
            ' missing EM_CSD table is created.
            CampoV = MyDataSet.Tables(Tabla).Columns(Campo).ColumnName
            On Error GoTo pErr_pfrCFDI_Actualiza
            MyAdapter.Dispose()
            MyDataSet.Dispose()
            If Campo <> CampoV Then
                SQL = "CREATE TABLE EM_CSD (IdCSD COUNTER CONSTRAINT indiceprim PRIMARY KEY, " &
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
                MyCmd = New OleDbCommand(SQL, cnnCFDIs)
                MyCmd.ExecuteNonQuery()
            End If
            Err.Clear()
            n = 1.17
            frmAP_Menu.ts2.Text = "Actualizando base de datos de la empresa v " & Format(n, "0.00")
            Application.DoEvents()

        End If


        ' Runs after all steps, or right away when dVersion is 1.2 or more. It records progress in
        ' the single DatosGenerales row with key 1.
        SQL = "SELECT * FROM DatosGenerales"
        MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
        MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        MyDataSet = New DataSet()
        MyAdapter.Fill(MyDataSet, "DatosGenerales")
        ' Supplies the UPDATE command used by MyAdapter.Update below.
        Dim MyCommandBuilder2 As OleDbCommandBuilder = New OleDbCommandBuilder(MyAdapter)
        MyDataRow = MyDataSet.Tables("DatosGenerales").Rows.Find(1)
        ' Only raises the stored version. For example, a stored 1.10 with n 1.17 becomes 1.17 with
        ' a new timestamp. A stored 1.20 with n 0 is left unchanged.
        If MyDataRow("Actualiza") < n Then
            MyDataRow("Actualiza") = n
            MyDataRow("UltimaActualizacion") = Now()
        End If
        ' EnEvento is reset to "N" whether or not the version changed.
        MyDataRow("EnEvento") = "N"

        MyAdapter.Update(MyDataSet, "DatosGenerales")
        MyDataSet.AcceptChanges()

        ' False signals success to the caller. The Exit Function keeps control out of the error
        ' labels below.
        pfrCFDI_Actualiza = False
        Exit Function


pErr_pfrCFDI_Actualiza:
        ' The message is shown only when an error is recorded. A jump caused by
        ' pfrCFDI_VerifDatosXML returning True may arrive without one, and then control simply
        ' falls through to the exit path.
        If Err.Number <> 0 Then
            ' Appends the error number and description to the step-specific text in Mensaje2.
            Mensaje2 = Mensaje2 & vbNewLine &
                "Error # " & CStr(Err.Number) & "; " & Err.Description

            MsgBox(Mensaje2, vbCritical, "Actualización de base de datos de la empresa")
            pfrCFDI_Actualiza = False
            GoTo pSalir_pfrCFDI_Actualiza
            Resume
        End If

pSalir_pfrCFDI_Actualiza:
        ' Errors in this bookkeeping are ignored, so a second failure cannot re-enter the handler.
        On Error Resume Next
        SQL = "SELECT * FROM DatosGenerales"
        MyAdapter = New OleDbDataAdapter(SQL, cnnCFDIs)
        MyAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        MyDataSet = New DataSet()
        MyAdapter.Fill(MyDataSet, "DatosGenerales")
        MyCommandBuilder2 = New OleDbCommandBuilder(MyAdapter)
        MyDataRow = MyDataSet.Tables("DatosGenerales").Rows.Find(1)
        ' n is the last step finished before the failure. For example, an error during step 1.07
        ' leaves n at 1.06, so the next run starts from an Actualiza of 1.06.
        If MyDataRow("Actualiza") < n Then
            MyDataRow("Actualiza") = n
            MyDataRow("UltimaActualizacion") = Now()
        End If
        MyDataRow("EnEvento") = "N"

        MyAdapter.Update(MyDataSet, "DatosGenerales")
        MyDataSet.AcceptChanges()

        ' True tells the caller that the upgrade stopped early, even though DatosGenerales was
        ' updated with the progress made.
        pfrCFDI_Actualiza = True

    End Function

End Module

' Closes the currently open company. It closes the open forms, stores counts and a backup time in
' the company database, copies the company's data into the matching Empresas row, and closes the
' connection. It then makes a dated copy of the company database file and keeps at most that copy
' plus the two newest older ones. It also stamps a local data file with the update time.
' pfrEMA_Cerrar returns False when the close finishes and True when a form stays open or an error
' stops it; pfrEMA_Cerrar_Total calls it and then clears the shared connections and globals again
' whatever the result.
Imports System.Data.OleDb
Imports System.IO

Partial Module modEMA

    ''' <summary>
    ''' sFormNoCerrar names one more form to leave open besides the menu and mail forms;
    ''' boCerrarManejador also closes and clears cnnSEM at the end.
    ''' </summary>
    Public Function pfrEMA_Cerrar(ByVal boCerrarManejador As Boolean,
                                  Optional sFormNoCerrar As String = "-") As Boolean
        Dim rtn As Boolean
        Dim sNombreFormAnt As String
        Dim nOpen As Integer
        Dim frmAnt As Form = Nothing
        Dim cnnEMS As OleDbConnection = Nothing
        On Error GoTo ErrorHandler

        rtn = True
        sNombreFormAnt = ""
        nOpen = 0
        gsTexto = "Progreso||Descargar"
        ' The menu's download timer is stopped so it cannot fire while the company closes; nothing
        ' in this function turns it back on.
        frmAP_Menu.timerDescargasSAT.Enabled = False
        ' Each pass closes at most one form and then restarts the For Each, because closing a form
        ' removes it from Application.OpenForms and enumeration cannot continue over the changed
        ' collection. The loop ends on the first pass that closes nothing.
        While rtn
            rtn = False
            For Each frm As Form In Application.OpenForms
                ' A form closed on the previous pass that is still listed had its close cancelled;
                ' returning True here stops the whole close instead of retrying that form forever.
                If frm Is frmAnt Then
                    '# key por si el mismo form sigue abierto
                    Return True
                End If

                If frm.Name <> frmAP_Menu.Name _
                And frm.Name <> frmUT_CorreoACE.Name _
                And frm.Name <> sFormNoCerrar Then
                    sNombreFormAnt = frm.Name
                    frmAnt = frm
                    frm.Close()
                    rtn = True
                    Exit For
                End If
                ' nOpen adds up every form passed over in all passes, including the whole last
                ' pass.
                nOpen = nOpen + 1
            Next frm
        End While
        gsTexto = ""
        If Application.OpenForms.Count > nOpen Then Return True

        'Actualizamos los datos generales de la empresa
        If Not cnnEMA Is Nothing Then
            If cnnEMA.State <> ConnectionState.Closed Then
                Dim cmd As String
                Dim adpEMAEmp As OleDbDataAdapter
                Dim dtsEMAEmp As DataSet
                Dim drwEMAEmp As DataRow
                '******
                cmd = "SELECT * FROM Empresa"
                adpEMAEmp = New OleDbDataAdapter(cmd, cnnEMA)
                ' AddWithKey loads the primary key, so Rows.Find(1) works and the command builder
                ' can build the UPDATE. If there is no row with key 1, the later assignments fail
                ' and control goes to ErrorHandler.
                adpEMAEmp.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dtsEMAEmp = New DataSet
                adpEMAEmp.Fill(dtsEMAEmp, "Empresa")
                drwEMAEmp = dtsEMAEmp.Tables("Empresa").Rows.Find(1)
                '******
                cmd = "SELECT Count(IdCta) AS CantMov FROM Catalogo_Cuentas"
                Dim adpCta As OleDbDataAdapter = New OleDbDataAdapter(cmd, cnnEMA)
                Dim dts As DataSet = New DataSet
                adpCta.Fill(dts, "Catalogo_Cuentas")
                If dts.Tables("Catalogo_Cuentas").Rows.Count > 0 Then
                    ' The count goes only into the in-memory Empresa row; it reaches the database
                    ' when adpEMAEmp.Update runs below and is also copied into the Empresas row.
                    drwEMAEmp.Item("CantCuentas") = dts.Tables("Catalogo_Cuentas").Rows(0).Item(0)
                End If
                dts.Dispose()
                adpCta.Dispose()
                '******
                cmd = "SELECT Count(IdPoliza) AS CantMov FROM Poliza"
                Dim adpPol As OleDbDataAdapter = New OleDbDataAdapter(cmd, cnnEMA)
                dts = New DataSet
                adpPol.Fill(dts, "Poliza")
                If dts.Tables("Poliza").Rows.Count > 0 Then
                    drwEMAEmp.Item("CantPolizas") = dts.Tables("Poliza").Rows(0).Item(0)
                End If
                dts.Dispose()
                adpPol.Dispose()
                '******
                'Guardamos la fecha y hora del respaldo
                cmd = "SELECT * FROM DatosGenerales"
                Dim adpDtsGrl As OleDbDataAdapter = New OleDbDataAdapter(cmd, cnnEMA)
                adpDtsGrl.MissingSchemaAction = MissingSchemaAction.AddWithKey
                dts = New DataSet
                adpDtsGrl.Fill(dts, "DatosGenerales")
                ' An empty DatosGenerales skips the backup time. A table with rows but no key 1
                ' leaves drwDtsGrl as Nothing, and the assignment then sends control to
                ' ErrorHandler.
                If dts.Tables("DatosGenerales").Rows.Count > 0 Then
                    Dim drwDtsGrl As DataRow
                    drwDtsGrl = dts.Tables("DatosGenerales").Rows.Find(1)
                    ' The command builder must exist before Update, because it generates the
                    ' UPDATE from the key columns loaded by AddWithKey.
                    Dim cbEMADtsGrl As OleDbCommandBuilder = New OleDbCommandBuilder(adpDtsGrl)
                    drwDtsGrl.Item("FechaResplado") = Now
                    adpDtsGrl.Update(dts, "DatosGenerales")
                End If
                adpDtsGrl.Dispose()
                dts.Dispose()
                '******
                Dim cbEMAEmp As OleDbCommandBuilder = New OleDbCommandBuilder(adpEMAEmp)
                adpEMAEmp.Update(dtsEMAEmp, "Empresa")
                cnnEMS = New OleDbConnection
                ' The Empresas row is written only when pfrEMS_Abrir returns False. It is matched
                ' by GUID_EMS against AP_DBg_EMA, which still holds the company id here and is
                ' cleared only after this block.
                If Not pfrEMS_Abrir(cnnEMS) Then
                    cmd = "SELECT * FROM Empresas"
                    Dim adpEmpresa As OleDbDataAdapter = New OleDbDataAdapter(cmd, cnnEMS)
                    adpEmpresa.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    Dim dtsEmpresa As DataSet = New DataSet
                    adpEmpresa.Fill(dtsEmpresa, "Empresas")
                    Dim dtrEmpresa() As DataRow = dtsEmpresa.Tables("Empresas").Select("GUID_EMS='" & AP_DBg_EMA & "'")
                    Dim cbbEmpresa As OleDbCommandBuilder = New OleDbCommandBuilder(adpEmpresa)
                    ' With no matching row nothing is written. Otherwise the row takes the
                    ' company's name, RFC, period and counts, and EnUso is set to 0.
                    If dtrEmpresa.Count > 0 Then
                        dtrEmpresa(0).Item("NomEmpresa") = drwEMAEmp.Item("NombreEmp")
                        dtrEmpresa(0).Item("RFC") = drwEMAEmp.Item("RFC")
                        dtrEmpresa(0).Item("EmpSelect") = AP_Autoriza
                        dtrEmpresa(0).Item("PeriodoAct") = drwEMAEmp.Item("EjercicioAct")
                        dtrEmpresa(0).Item("EnUso") = 0
                        dtrEmpresa(0).Item("CantCuentas") = drwEMAEmp.Item("CantCuentas")
                        dtrEmpresa(0).Item("CantPolizas") = drwEMAEmp.Item("CantPolizas")
                        adpEmpresa.Update(dtsEmpresa, "Empresas")
                        dtsEmpresa.AcceptChanges()
                    End If
                    adpEmpresa.Dispose()
                    dtsEmpresa.Dispose()
                    dtrEmpresa = Nothing
                    cnnEMS.Close()
                End If
                '******
                dts.Dispose()
                dtsEMAEmp.Dispose()
                drwEMAEmp = Nothing
                adpEMAEmp.Dispose()
            End If
        End If
        With frmAP_Menu
            .txEmpresa.Text = ""
        End With

        AP_DBg_EMA = ""

        If Not cnnEMA Is Nothing Then
            If cnnEMA.State <> ConnectionState.Closed Then cnnEMA.Close()
        End If
        cnnEMA = Nothing

        Call pfrCFDI_Cerrar()
        Call pfaVerifMenus(False, -1)
        ' AP_DBu_EMA holds the company database path. Example: a file named Demo is copied to
        ' Respaldos\Sistema\Demo_ plus the pffFecha stamp plus .md_, under the directory that
        ' pfwPath_DirFuente returns for AP_Ubicacion.
        If AP_DBu_EMA <> "" Then
            If My.Computer.FileSystem.FileExists(AP_DBu_EMA) Then
                Dim sDirRespaldo As String
                Dim sNomEMARespaldo As String
                sDirRespaldo = pfwPath_DirFuente(AP_Ubicacion)
                sNomEMARespaldo = pfwPath_Archivo(AP_DBu_EMA, False)
                Call pfwPath_DirVerif(sDirRespaldo)
                sDirRespaldo = sDirRespaldo & "Respaldos\Sistema\"
                Call pfwPath_DirVerif(sDirRespaldo)
                sDirRespaldo = sDirRespaldo & sNomEMARespaldo & _
                                "_" & pffFecha(Now, "FSA", True) & ".md_"
                sNomEMARespaldo = AP_DBu_EMA
                ' Cleared before the copy, so a later call skips the backup even if this copy
                ' fails.
                AP_DBu_EMA = ""
                ' An existing file with the same stamp is kept, so two closes that get the same
                ' stamp leave one backup.
                If Not My.Computer.FileSystem.FileExists(sDirRespaldo) Then
                    FileCopy(sNomEMARespaldo, sDirRespaldo)
                End If
                ' The leading "\" makes InStr find the name where a file name starts; the text
                ' after it, up to the first ".", is the date stamp.
                sNomEMARespaldo = "\" & pfwPath_Archivo(sNomEMARespaldo, False) & "_"
                Dim s(1) As String
                Dim dFecha(1) As Date
                Dim dtFecha As Date
                Dim n As Integer
                ' Among the older backups, slot 0 holds the newest date and slot 1 the second
                ' newest. A file older than both is deleted, and a newer file pushes the one in
                ' slot 1 out and deletes it.
                For Each st As String In My.Computer.FileSystem.GetFiles(pfwPath_Dir(sDirRespaldo),
                                FileIO.SearchOption.SearchTopLevelOnly,
                                Mid(sNomEMARespaldo, 2) & "*.md_")

                    ' GetFiles under Mono returns "/" paths, so both sides are compared with "\".
                    n = InStr(Replace(st, "/", "\"), sNomEMARespaldo, CompareMethod.Text)
                    ' The copy just made is excluded, so it is kept and never ranked. n comes from
                    ' the path with "/" replaced but is used on st; the lengths match because one
                    ' character replaces one.
                    If Replace(st, "/", "\") <> Replace(sDirRespaldo, "/", "\") And n > 1 Then
                        sNombreFormAnt = Mid(st, n + sNomEMARespaldo.Length)
                        n = InStr(sNombreFormAnt, ".", CompareMethod.Text)
                        sNombreFormAnt = Mid(sNombreFormAnt, 1, n - 1)
                        dtFecha = CVFechaTxt(sNombreFormAnt, False)
                        If s(0) = "" Then
                            s(0) = st
                            dFecha(0) = dtFecha
                        Else
                            If s(1) = "" Then

                                If dFecha(0) > dtFecha Then
                                    s(1) = st
                                    dFecha(1) = dtFecha
                                Else
                                    s(1) = s(0)
                                    dFecha(1) = dFecha(0)
                                    s(0) = st
                                    dFecha(0) = dtFecha
                                End If
                            Else
                                ' Example: older backups dated 1, 2 and 3 arrive in that order. 1
                                ' fills slot 0. 2 is newer, so 1 moves to slot 1 and 2 to slot 0.
                                ' 3 is newer than 2, so 1 is deleted, 2 moves to slot 1 and 3
                                ' takes slot 0.
                                If dtFecha > dFecha(0) Then
                                    pfw_Archivo_Eliminar(s(1))
                                    s(1) = s(0)
                                    dFecha(1) = dFecha(0)
                                    s(0) = st
                                    dFecha(0) = dtFecha
                                Else
                                    If dtFecha > dFecha(1) Then
                                        pfw_Archivo_Eliminar(s(1))
                                        s(1) = st
                                        dFecha(1) = dtFecha
                                    Else
                                        ' Older than both kept dates, so this file is deleted at
                                        ' once.
                                        pfw_Archivo_Eliminar(st)
                                    End If
                                End If
                            End If

                        End If
                    End If
                Next
            End If
        End If

        Dim sDirEMA As String
        Dim sDirEMAW As String
        ' CEema.md_ is created from CEem.md_ only when it is missing; an existing copy is never
        ' overwritten.
        sDirEMA = Path.Combine(AP_Ubicacion, "CEem.md_")
        sDirEMAW = Path.Combine(AP_Ubicacion, "CEema.md_")
        cnnEMA = Nothing
        cnnEMA = New OleDbConnection
        If Not IO.File.Exists(sDirEMAW) Then
            If IO.File.Exists(sDirEMA) Then
                ' From here on, errors are ignored instead of going to ErrorHandler, so a failed
                ' copy, open or update does not stop the rest of the close.
                On Error Resume Next
                IO.File.Copy(sDirEMA, sDirEMAW)
            End If
        End If
        If IO.File.Exists(sDirEMAW) Then
            ' Set again because the earlier Resume Next runs only on the copy branch. With it, a
            ' failed open or update moves on to the next line, and the function still returns
            ' False.
            On Error Resume Next
            Dim sCadena As String
            Dim cmd As String
            ' Jet 4.0 connection to that file with a workgroup file and a database password.
            sCadena = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sDirEMAW & ";"
            sCadena = sCadena + "Persist Security Info=False;" +
                      "Jet OLEDB:System database=System.MDW;" +
                      "Jet OLEDB:Database Password=" & "DB_PASSWORD_PLACEHOLDER"
            cnnEMA.ConnectionString = sCadena
            cnnEMA.Open()

            cmd = "SELECT * FROM DatosGenerales"
            Dim adp As OleDbDataAdapter = New OleDbDataAdapter(cmd, cnnEMA)
            adp.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Dim dts As DataSet = New DataSet
            adp.Fill(dts, "DatosGenerales")
            Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(adp)
            Dim drw As DataRow
            ' The row with key 1 gets the current time, and EnEvento is set to "N".
            drw = dts.Tables("DatosGenerales").Rows.Find(1)
            drw.Item("UltimaActualizacion") = Now
            drw.Item("EnEvento") = "N"
            adp.Update(dts, "DatosGenerales")
            dts.AcceptChanges()
            ' cnnEMA is left as a new unopened connection, not Nothing, so code that tests it must
            ' check State, as this function does.
            cnnEMA.Dispose()
            cnnEMA = Nothing
            cnnEMA = New OleDbConnection
        End If

        If boCerrarManejador Then
            If Not cnnSEM Is Nothing Then
                If cnnSEM.State <> ConnectionState.Closed Then
                    cnnSEM.Close()
                End If
            End If
            cnnSEM = Nothing
        End If
        ' False means every step of the close ran.
        Return False

' Any error before the Resume Next points lands here. The catalogue connection is disposed, the
' message is shown, and True is returned; forms already closed and rows already saved stay that
' way.
ErrorHandler:
        If Not cnnEMS Is Nothing Then cnnEMS.Dispose()
        MsgBox("Error al cerrar la empresa actual" & vbCrLf &
               "Error # " & Err.Number & "; " & Err.Description, MsgBoxStyle.Critical, "Empresas")
        Return True
        Resume

    End Function

    ''' <summary>
    ''' Ignores the result of pfrEMA_Cerrar and repeats the clearing of the menu text, AP_DBg_EMA,
    ''' cnnEMA, the CFDI close, the menus and cnnSEM, so these run even when that call stopped
    ''' partway. Here cnnEMA is only closed, not set to Nothing. It returns False on every path.
    ''' </summary>
    Public Function pfrEMA_Cerrar_Total() As Boolean
        Call pfrEMA_Cerrar(True, "-")
        With frmAP_Menu
            .txEmpresa.Text = ""
        End With

        AP_DBg_EMA = ""

        If Not cnnEMA Is Nothing Then
            If cnnEMA.State <> ConnectionState.Closed Then
                cnnEMA.Close()
            End If
        End If
        Call pfrCFDI_Cerrar()
        Call pfaVerifMenus(False, -1)
        If Not cnnSEM Is Nothing Then
            If cnnSEM.State <> ConnectionState.Closed Then
                cnnSEM.Close()
            End If
        End If
        cnnSEM = Nothing
        Return False
    End Function

End Module

' Opens a company's CFDI database file through Jet OLE DB, checks that its DatosGenerales row has
' the expected version and update level, and closes the connection again on request. Both
' functions share the module-level connection: pfrCFDI_Abrir replaces and opens it, and
' pfrCFDI_Cerrar closes it and clears it. Opening may wait for another session's "Act" marker to
' clear, claim that marker, and call pfrCFDI_Actualiza before checking the level again. Both
' functions return False on success and True after showing a message.
Imports System.Data.OleDb

Partial Module modCFDIs

    ''' <summary>
    ''' Open from a successful pfrCFDI_Abrir until pfrCFDI_Cerrar, and closed by pfrCFDI_Abrir on
    ''' each failure it detects.
    ''' </summary>
    Dim cnnCFDIs As New OleDbConnection

#Region "Apertura y Cierre de la Base de datos de Los CFDIs"
    Public Function pfrCFDI_Abrir(ByVal sArchCFDI As String, ByVal actualizacionForzada As Boolean) As Boolean
        On Error GoTo ErrorAbrir

        Dim sError As String = "Error al abrir la base de datos de los CFDIs la empresa seleccionada"
        frmAP_Menu.ts2.Text = "Ubicación : " & sArchCFDI

        If Not My.Computer.FileSystem.FileExists(sArchCFDI) Then
            sError = "No se puede localizar el archivo de la empresa en la ubicación: " & sArchCFDI
            GoTo ErrorAbrir
        End If

        ' A read-only file is set to Normal so Jet can open it for writing; this also clears any
        ' other attributes it had.
        If GetAttr(sArchCFDI) And FileAttribute.ReadOnly Then
            SetAttr(sArchCFDI, FileAttribute.Normal)
        End If

        cnnCFDIs = Nothing
        cnnCFDIs = New OleDbConnection

        Dim sConn As String = "Provider=Microsoft.Jet.OLEDB.4.0;"
        sConn &= "Data Source=" & sArchCFDI & ";"
        sConn &= "Persist Security Info=False;"
        sConn &= "Jet OLEDB:System database=System.MDW;"
        sConn &= "Jet OLEDB:Database Password=YOUR_DB_PASSWORD"

        cnnCFDIs.ConnectionString = sConn
        cnnCFDIs.Open()

        sError = "Error al actualizar los datos de las CFDIs"

        ' The rows read here are discarded, so this query only proves that the CFDIs table can be
        ' read; if it cannot, the error goes to ErrorAbrir with the message set just above.
        Dim sSQL As String = "SELECT * FROM CFDIs WHERE (IdXML = 0)"

        Dim daCFDIs As New OleDbDataAdapter(sSQL, cnnCFDIs)
        ' AddWithKey loads the primary key, which Rows.Find and the command builders below depend
        ' on.
        daCFDIs.MissingSchemaAction = MissingSchemaAction.AddWithKey

        Dim dsCFDIs As New DataSet
        daCFDIs.Fill(dsCFDIs, "CFDIs")

        daCFDIs.Dispose()
        daCFDIs = Nothing

        dsCFDIs.Dispose()
        dsCFDIs = Nothing

        ' DATOS GENERALES DE LA EMPRESA ------------------------------------------------------

        sSQL = "SELECT * FROM DatosGenerales"

        daCFDIs = New OleDbDataAdapter(sSQL, cnnCFDIs)
        daCFDIs.MissingSchemaAction = MissingSchemaAction.AddWithKey

        dsCFDIs = New DataSet
        daCFDIs.Fill(dsCFDIs, "DatosGenerales")

        If dsCFDIs.Tables("DatosGenerales").Rows.Count < 1 Then

            sError = "No se puede localizar los datos de empresa seleccionada"
            daCFDIs.Dispose()
            dsCFDIs.Dispose()
            cnnCFDIs.Close()
        Else

            ' Looks up the row whose key is 1; if there is none, the next field access raises an
            ' error that goes to ErrorAbrir.
            Dim dCFDIg As DataRow = dsCFDIs.Tables("DatosGenerales").Rows.Find(1)

            ' Only version 1.0 is accepted.
            If dCFDIg("Version") <> 1.0 Then

                sError = "La base de datos de los CFDIs de la Empresa no pertenece a la versión actual de ZenroRel, Favor de Verificar..."
                daCFDIs.Dispose()
                dsCFDIs.Dispose()
                cnnCFDIs.Close()
            Else

                '' Identificador unico de EMpresa
                If IsDBNull(dCFDIg("GUID_EMS")) OrElse dCFDIg("GUID_EMS").ToString = "" Then
                    ' The builder generates the UPDATE command that daCFDIs.Update needs to write
                    ' the changed row back.
                    Dim cb As New OleDb.OleDbCommandBuilder(daCFDIs)

                    dCFDIg("GUID_EMS") = AP_DBg_EMA
                    daCFDIs.Update(dsCFDIs, "DatosGenerales")

                    dsCFDIs.AcceptChanges()
                End If

                ' A level of 1.17 passes without an update, a lower level is updated below, and a
                ' higher level is rejected.
                If dCFDIg("Actualiza") > 1.17 Then
                    sError = "La base de datos de los CFDIs de la Empresa tiene una actualización mayor que la existente en esta versión, deberá bajar una nueva actualización del programa ZenroRel para poder abrir este archivo"
                    daCFDIs.Dispose()
                    dsCFDIs.Dispose()
                    cnnCFDIs.Close()
                Else
                    Dim iLoad As Long = 0
                    Dim dtOpen As Date = Now
                    frmAP_Menu.ts2.Text = "Esperando tomar el control de la base de datos de los CFDIs de la empresa"
                    ' "Act" in EnEvento means another session holds the database for an update;
                    ' the row is read again about once a second until the marker clears.
                    Do While dCFDIg("EnEvento") = "Act"
                        daCFDIs.Dispose()
                        dsCFDIs.Dispose()
                        dCFDIg = Nothing

                        frmAP_Menu.ts2.Text = "Esperando tomar el control de la base de datos de los CFDIs de la empresa (" & CStr(iLoad) & ")"
                        System.Windows.Forms.Application.DoEvents()
                        System.Threading.Thread.Sleep(1000)  ' delay
                        iLoad = iLoad + 1
                        ' Asks after 60 passes or once DateDiff counts one minute boundary, which
                        ' can happen sooner than 60 seconds. On Yes, iLoad becomes 61, so the loop
                        ' reads the row once more and then exits even if the marker is still set.
                        If iLoad > 60 Or DateDiff("n", dtOpen, Now) >= 1 Then
                            If MsgBox("¿ Desea tomar el control de la base de datos de los CFDIs de la empresa para actualizarla ?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "Actualización de la empresa") <> MsgBoxResult.Yes Then
                                sError = "No ha sido posible actualizar el archivo de los CFDIs de la Empresa"
                                cnnCFDIs.Close()
                                GoTo ErrorAbrir
                            End If
                            iLoad = 61
                        End If

                        ' DATOS GENERALES DE LA EMPRESa
                        sSQL = "SELECT * FROM DatosGenerales"

                        daCFDIs = New OleDbDataAdapter(sSQL, cnnCFDIs)
                        daCFDIs.MissingSchemaAction = MissingSchemaAction.AddWithKey

                        dsCFDIs = New DataSet
                        daCFDIs.Fill(dsCFDIs, "DatosGenerales")
                        dCFDIg = dsCFDIs.Tables("DatosGenerales").Rows.Find(1)

                        If iLoad > 60 Then Exit Do
                    Loop

                    ' A forced update passes 0 instead of the stored level to pfrCFDI_Actualiza.
                    If (dCFDIg("Actualiza") < 1.17) Or actualizacionForzada Then

                        Dim dUltActualiza As Double = If(actualizacionForzada, 0, dCFDIg("Actualiza"))

                        Dim cb As New OleDb.OleDbCommandBuilder(daCFDIs)
                        ' Writes the "Act" marker before updating, so other sessions opening the
                        ' file wait in the loop above.
                        dCFDIg("EnEvento") = "Act"
                        daCFDIs.Update(dsCFDIs, "DatosGenerales")
                        dsCFDIs.AcceptChanges()

                        daCFDIs.Dispose()
                        dsCFDIs.Dispose()
                        dCFDIg = Nothing

                        ' Actualizar la empresa
                        If pfrCFDI_Actualiza(dUltActualiza) Then Return True

                        sSQL = "SELECT * FROM DatosGenerales"

                        daCFDIs = New OleDbDataAdapter(sSQL, cnnCFDIs)
                        daCFDIs.MissingSchemaAction = MissingSchemaAction.AddWithKey

                        dsCFDIs = New DataSet
                        daCFDIs.Fill(dsCFDIs, "DatosGenerales")
                        dCFDIg = dsCFDIs.Tables("DatosGenerales").Rows.Find(1)
                    End If


                    ' The row is read again after the update, so a level still below 1.17 counts
                    ' as a failed update.
                    If dCFDIg("Actualiza") < 1.17 Then
                        sError = "NO HA SIDO POSIBLE ACTAULIZAR LA BASE DE DATOS DE LOS CFDIs DE LA EMPRESA"
                        daCFDIs.Dispose()
                        dsCFDIs.Dispose()
                        cnnCFDIs.Close()
                    Else

                        pfrCFDI_Veificar()

                        daCFDIs.Dispose()
                        dsCFDIs.Dispose()
                        dCFDIg = Nothing

                        ' The path is stored only on the success path, just before the function
                        ' returns False.
                        AP_DBuc_EMA = sArchCFDI

                        frmAP_Menu.ts2.Text = ""
                        Return False
                    End If
                End If
            End If
        End If

' Reached by an explicit GoTo, by any runtime error through On Error, or by falling through after
' a failed check; Err.Number is nonzero only in the runtime-error case.
ErrorAbrir:
        If Err.Number Then
            sError &= vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If

        MsgBox(sError, MsgBoxStyle.Information, "ZenroRel")

        Return True
    End Function

    Public Function pfrCFDI_Cerrar() As Boolean
        On Error GoTo ErrorCerrar
        ' State is a ConnectionState value, so any state other than Closed (0) counts as true and
        ' the connection is closed.
        If cnnCFDIs IsNot Nothing AndAlso cnnCFDIs.State Then cnnCFDIs.Close()
        cnnCFDIs = Nothing
        Return False

ErrorCerrar:
        MsgBox("Error al cerrar los CFDIs de la empresa actual" & vbNewLine &
               "Error # " & CStr(Err.Number) & "; " & Err.Description, MsgBoxStyle.Critical, "Empresas")

        Return True
    End Function
#End Region


End Module

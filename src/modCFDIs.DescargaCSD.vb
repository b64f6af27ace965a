' Unpacks a bulk-download ZIP from the SAT and loads each extracted XML as a CFDI, and copies
' digital-certificate records into the EM_CSD table and reads them back. The two download steps
' run in order: DescompactarArchivo returns the list of extracted paths, and CargarArchivos takes
' that list. Both write to the same respuestaDescarga object, which collects log lines and the
' descompactado flag. Progress text goes to the status labels on frmAP_Menu, and DoEvents keeps
' the window repainting during the long loops.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports ACE
Imports System.Xml.Serialization
Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Security.Cryptography.X509Certificates
Imports ZenroRel.modEtiquetasFormas
Imports ZenroRel.modACE_Comun
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json

Partial Module modCFDIs

    ''' <summary>
    ''' Returns the paths of the extracted files, or an empty list if the ZIP was not downloaded or
    ''' has no path; both of those cases are logged.
    ''' </summary>
    Public Function pfrCFDI_SolicitudesDescargaPendientes_DescompactarArchivo(ByRef respuestaDescarga As DescargaCFDI.SAT_DescargaCFDI.SolicitudDescargaRespuesta) As List(Of String)
        Dim archivos As New List(Of String)
        If Not respuestaDescarga.descargado Then
            respuestaDescarga.log.AppendLine("El archivo ZIP no ha sido descargado")
            Return archivos
        End If
        If String.IsNullOrEmpty(respuestaDescarga.archivoDescarga) Then
            respuestaDescarga.log.AppendLine("El archivo ZIP no existe")
            Return archivos
        End If
        ' Each file is extracted into the folder that holds the ZIP.
        Dim directorio As String = pfwPath_Dir(respuestaDescarga.archivoDescarga)
        Dim msg As String
        msg = $"Abriendo archivo zip: {respuestaDescarga.archivoDescarga}"
        frmAP_Menu.ts1.Text = msg
        frmAP_Menu.ts2.Text = "Descompactando"
        System.Windows.Forms.Application.DoEvents()

        Try
            Using zip As ZipArchive = ZipFile.OpenRead(respuestaDescarga.archivoDescarga)
            For Each archivoZip As ZipArchiveEntry In zip.Entries
                ' Folder entries in a ZipArchive have an empty Name and have no content to
                ' extract.
                If String.IsNullOrEmpty(archivoZip.Name) Then
                    Continue For
                End If
                msg = $"Descompactando archivo: {archivoZip.Name}"
                frmAP_Menu.ts2.Text = msg
                System.Windows.Forms.Application.DoEvents()

                Dim archivoXML As String = Path.Combine(directorio, pfwPath_Archivo(archivoZip.Name, True))

                ' ExtractToFile without overwrite throws when the target exists, so an existing
                ' file is kept and logged instead. On a second run the same paths are still
                ' returned.
                If File.Exists(archivoXML) Then
                    respuestaDescarga.log.AppendLine($"Archivo existente {archivoXML}")
                    frmAP_Menu.ts2.Text = $"Archivo existente {archivoXML}"
                Else
                    archivoZip.ExtractToFile(archivoXML)
                    respuestaDescarga.log.AppendLine($"Archivo descargado {archivoXML}")
                    frmAP_Menu.ts2.Text = $"Archivo descargado {archivoXML}"
                End If
                System.Windows.Forms.Application.DoEvents()
                ' Files that already existed are added too, so the caller gets every XML in the
                ' package.
                archivos.Add(archivoXML)
            Next
            End Using
            If archivos.Count > 0 Then
                respuestaDescarga.log.AppendLine("Archivos descompactados")
                ' The flag is set only when at least one file entry was found. An empty ZIP leaves
                ' it False.
                respuestaDescarga.descompactado = True
            Else
                respuestaDescarga.log.AppendLine("No se descompactaron archivos")
            End If
        Catch ex As Exception
            ' msg holds the last status text, either the ZIP being opened or the entry being
            ' extracted, so the log shows where the failure happened.
            respuestaDescarga.log.AppendLine($"{msg}, {ex.Message}")
        End Try

        Return archivos
    End Function
    Public Sub pfrCFDI_SolicitudesDescargaPendientes_CargarArchivos(ByRef respuestaDescarga As DescargaCFDI.SAT_DescargaCFDI.SolicitudDescargaRespuesta, archivos As List(Of String))
        ' Holds 15 rows by one column. ReDim Preserve can only grow the last dimension, so each
        ' CFDI takes one column.
        Dim cfdis(,) As String = New String(14, 0) {}
        Dim numCFDIs As Integer = 0
        For Each archivoxml As String In archivos
            If File.Exists(archivoxml) Then
                respuestaDescarga.log.AppendLine("Cargando CFDI : " & archivoxml)
                ' Missing files are skipped without advancing numCFDIs, so the columns stay
                ' contiguous. With files a, b (missing) and c, a fills column 0 and c fills column
                ' 1.
                ReDim Preserve cfdis(14, numCFDIs)
                pfrCFDI_DatosXML2(archivoxml, cfdis, numCFDIs)
                pfrCFDI_GuardarXML(cfdis, numCFDIs, "", True, New String() {})
                numCFDIs += 1
            End If
        Next
    End Sub

#Region "Certificados Sello digitas"
    ''' <summary>
    ''' Inserts each certificate from pfrEM_CSD whose series is not yet in EM_CSD and leaves
    ''' existing rows unchanged. One exception stops the loop, but rows already inserted stay saved.
    ''' </summary>
    Public Sub pfrCFDI_CSD_Carga()
        Dim lista As List(Of modDef.Certificados) = pfrEM_CSD()
        If lista Is Nothing OrElse lista.Count < 1 Then Return

        Dim sSql As String
        Dim daNom As OleDbDataAdapter
        Dim dsCFDI As DataSet
        Dim msg As String

        Try
            For Each registro In lista
                msg = $"Verificando el certificado {registro.Serie}"
                sSql = "SELECT * FROM EM_CSD WHERE (CSD_Serie = ?)"
                daNom = New OleDbDataAdapter(sSql, cnnCFDIs)
                ' OleDb binds parameters by position to the "?" placeholder, so the name given
                ' here does not matter.
                daNom.SelectCommand.Parameters.AddWithValue("@Serie", registro.Serie)
                dsCFDI = New DataSet
                ' Fill still builds the table schema when no row matches, so NewRow below gets
                ' every column.
                daNom.MissingSchemaAction = MissingSchemaAction.AddWithKey
                daNom.Fill(dsCFDI, "EM_CSD")
                If dsCFDI.Tables("EM_CSD").Rows.Count > 0 Then
                Else
                    msg = "Error al guardar una nueva la solicitud de descarga masiva al SAT"
                    ' The builder creates the INSERT command that Update uses from the adapter's
                    ' SELECT.
                    Dim cbCFDI As New OleDbCommandBuilder(daNom)
                    Dim drCFDI As DataRow
                    drCFDI = dsCFDI.Tables("EM_CSD").NewRow
                    With drCFDI
                        .BeginEdit()
                        .Item("CSD_Tipo") = registro.TipoCer
                        .Item("CSD_Serie") = registro.Serie
                        .Item("CSD_Inicio") = registro.InicioVigencia
                        .Item("CSD_Fin") = registro.FinVigencia
                        .Item("CSD_Clave") = registro.Contrasena
                        .Item("CSD_Act") = registro.Activo
                        .Item("CSD_UsoLlave") = registro.UsoCer
                        .Item("CSD_UsoExtLlave") = registro.UsoExtCer
                        .Item("CSD_CP_RFC") = registro.VerificaRfcCer
                        .Item("CSD_CP_Llave") = registro.VerificaClavePrivada
                        .Item("CSD_CP_Corr") = registro.VerificaContrasena
                        .Item("CSD_Cer") = registro.cer
                        .Item("CSD_Key") = registro.key
                        .EndEdit()
                    End With
                    dsCFDI.Tables("EM_CSD").Rows.Add(drCFDI)
                    daNom.Update(dsCFDI, "EM_CSD")
                    dsCFDI.AcceptChanges()
                End If
            Next
        Catch ex As Exception
            msg &= "Error: " & ex.Message
            MsgBox(msg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Certificados")
        End Try

    End Sub
    ''' <summary>
    ''' Returns the unexpired "Fiel" records, newest start date first. On any error it shows a
    ''' message and returns Nothing, so callers must tell Nothing apart from an empty list.
    ''' </summary>
    Public Function pfrCFDI_CSD() As List(Of modDef.Certificados)
        On Error GoTo fin
        Dim sSql As String
        Dim daCon As OleDbDataAdapter
        Dim dsCon As DataSet
        Dim drCon As DataRow
        Dim datos As New modDef.Certificados
        Dim milista As New List(Of modDef.Certificados)
        Dim msgErr As String = "Error al verificar datos del Certificado del Sello Digital"
        ' The date from pffFecha_Busq is joined into the SQL text, so only rows whose CSD_Fin is
        ' later than the current time are read.
        sSql = $"SELECT * FROM EM_CSD WHERE (CSD_Tipo = 'Fiel' AND CSD_Fin > {pffFecha_Busq(Now, False)}) ORDER BY CSD_Inicio DESC"
        daCon = New OleDbDataAdapter(sSql, cnnCFDIs)
        daCon.MissingSchemaAction = MissingSchemaAction.AddWithKey
        dsCon = New DataSet
        daCon.Fill(dsCon, "EM_CSD")
        For Each drCon In dsCon.Tables("EM_CSD").Rows
            ' A new instance is made for each row, so every list entry is a separate object.
            datos = New modDef.Certificados
            datos.Id = drCon("IdCSD")
            datos.TipoCer = drCon("CSD_Tipo")
            datos.Serie = drCon("CSD_Serie")
            datos.InicioVigencia = drCon("CSD_Inicio")
            datos.FinVigencia = drCon("CSD_Fin")
            ' The certificate and key come from the CSD_Cer and CSD_Key columns, not from files,
            ' so the file locations are left blank.
            datos.UbicCer = ""
            datos.UbicKey = ""
            datos.Contrasena = drCon("CSD_Clave")
            datos.eFirmaGuardada = False
            datos.ContrasenaGuardada = True
            datos.Activo = drCon("CSD_Act")
            datos.UsoCer = drCon("CSD_UsoLlave")
            datos.UsoExtCer = drCon("CSD_UsoExtLlave")
            'VerificaCers
            datos.VerificaRfcCer = drCon("CSD_CP_RFC")
            datos.VerificaClavePrivada = drCon("CSD_CP_Llave")
            datos.VerificaContrasena = drCon("CSD_CP_Corr")
            datos.cer = drCon("CSD_Cer")
            datos.key = drCon("CSD_Key")
            milista.Add(datos)
        Next
        Return milista

' The success path returns before this label, so the message appears only after an error.
fin:
        If Err.Number <> 0 Then msgErr &= vbNewLine & "Error # " & Err.Number & "; " & Err.Description
        MsgBox(msgErr, MsgBoxStyle.Information, "Datos del CSD")
        Return Nothing
    End Function
#End Region

    Public Class PeriodosPendientesDescarga
        Public emitidos As Boolean
        Public mes As Integer
        Public año As Integer
    End Class

End Module

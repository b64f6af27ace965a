Imports System.Data.OleDb

Module modTT
  Private cnnTT As New OleDbConnection
  Public Function pfrTT_Abrir() As Boolean
    'La funcion pfrTT_Abrir devuelve "True" si se presento algun error y "False" en el evento contrario
    'Abre la base de datos de Tablas y Tarifas
    On Error GoTo pfrTT_Abrir_Err
    Dim sError As String = "Error al abrir la base de datos de Tablas y Tarifas seleccionada"
    If AP_TT_Ubicacion = "" Then
      ' With no location set, the tables are looked for in the parent folder of AP_Ubicacion, and
      ' that folder is kept for later calls.
      AP_TT_Ubicacion = My.Computer.FileSystem.GetParentPath(AP_Ubicacion)
    End If
    Dim sArchivoINPC As String = My.Computer.FileSystem.CombinePath(AP_TT_Ubicacion, "TT26.md_")
    frmAP_Menu.ts1.Text = "Abriendo de Tablas y Tarifas"
    frmAP_Menu.ts2.Text = "Ubicación : " & sArchivoINPC
    If Not My.Computer.FileSystem.FileExists(sArchivoINPC) Then
      sError = "No se puede localizar el archivo de Tablas y Tarifas en la ubicación: " & sArchivoINPC
      GoTo pfrTT_Abrir_Err
    End If

    If (GetAttr(sArchivoINPC) And FileAttribute.ReadOnly) <> 0 Then
      'Cambiamos los atributos del archivo si este es solo de lectura
      SetAttr(sArchivoINPC, vbNormal)
    End If
    cnnTT = Nothing
    cnnTT = New OleDbConnection

    Dim strSource As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Persist Security Info=False;Jet OLEDB:System database = System.MDW;Jet OLEDB:Database Password = {1}",
                                            sArchivoINPC, "<TT_DATABASE_PASSWORD>")
    cnnTT.ConnectionString = strSource
    cnnTT.Open()
    frmAP_Menu.ts1.Text = "Abriendo Tablas y Tarifas " & modACE_Comun.pfwPath_Archivo(sArchivoINPC, True)
    frmAP_Menu.ts2.Text = "Actualizando datos."
    frmAP_Menu.ts1.Text = ""
    frmAP_Menu.ts2.Text = ""
    Exit Function
pfrTT_Abrir_Err:
    ' A missing file jumps here with Err.Number at 0, so only the location message is shown.
    If Err.Number <> 0 Then
      sError &= vbCrLf & "Error # " & Err.Number & "; " & Err.Description
    End If
    MsgBox(sError, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ZenroRel")
    GoTo pfrTT_Abrir_Salir
    Resume
pfrTT_Abrir_Salir:
    pfrTT_Abrir = True
    Exit Function
  End Function
  Public Function pfrTT_Cerrar() As Boolean
    'La funcion pfrTT_Cerrar devuelve "True" si se presento algun error y "False" en el evento contrario
    'Cierra la base de datos de Tablas y Tarifas
    On Error GoTo pfrTT_Cerrar_Err
    If cnnTT IsNot Nothing Then
      If cnnTT.State Then
        cnnTT.Close()
      End If
    End If
    cnnTT = Nothing
    Exit Function
pfrTT_Cerrar_Err:
    MsgBox("Error al cerrar Tablas y Tarifas" & vbCrLf & "Error # " & Err.Number & "; " &
    Err.Description, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical,
    "Tablas y Tarifas")
    GoTo pfrTT_Cerrar_Salir
    Resume
pfrTT_Cerrar_Salir:
    pfrTT_Cerrar = True
    Exit Function
  End Function
  ''' <summary>
  ''' Keeps the connection when its state is not Closed; otherwise it reopens it and returns True
  ''' only if that fails.
  ''' </summary>
  Public Function pfrTT_VerificarEdo(boConConexion As Boolean, Optional ByVal boMostarInicio As Boolean = False) As Boolean
    On Error Resume Next
    If cnnTT IsNot Nothing Then
      If cnnTT.State Then
        boConConexion = True
        Exit Function
      End If
    End If
    boConConexion = False
    cnnTT = Nothing
    'Abrimos Tablas y Tarifas
    Return pfrTT_Abrir()
  End Function
#Region "INPC"
  Public Function pfrTT_INPC_Factor(ByVal fINPC As Date,
          Optional ByVal boBuscarINPC As Boolean = True,
          Optional ByRef sMesINPC As String = "") As Double
    'Recupera el valor del INPC de acuerdo a la fecha y mes especificada
    'Opcionalmente se puede buscar entre las tablas y tarifas para obtener el INPC
    'la función va a devolver el factor del INPC, si hubo un error devolvera 0
    On Error GoTo SalirError
    Dim boConConexion As Boolean
    Dim sError As String = "Error al abrir datos de los INPC"
    Dim fMesINPC As Date = fINPC
    ' Mes is matched on the first day of the month, so any day maps to its month, e.g. the 17th of
    ' March becomes March 1.
    If fINPC.Day <> 1 Then
      'El día debe ser del 1 al primero de cada mes
      fMesINPC = New Date(fINPC.Year, fINPC.Month, 1)
    End If
    sMesINPC = ""
    Dim sSql As String
    Dim dINPC As Double = 0
    ' pfrTT_VerificarEdo returns True only when the connection was closed and reopening failed, so
    ' the function then returns 0 without querying.
    If pfrTT_VerificarEdo(boConConexion, False) Then Exit Function
    ' Rows with an Indice of 0 count as missing for the month.
    sSql = "SELECT * FROM RecargosActualizaciones WHERE (RecargosActualizaciones.Mes = " & modACE_Comun.pffFecha_Busq(fMesINPC, False) & " AND RecargosActualizaciones.Indice <> 0)"
    Dim oAdapt As OleDbDataAdapter
    Dim oDs As DataSet
    Dim oRs As DataRow
    oAdapt = New OleDbDataAdapter(sSql, cnnTT)
    oAdapt.MissingSchemaAction = MissingSchemaAction.AddWithKey
    oDs = New DataSet
    ' sError is updated before each step so the error message points at the step that failed.
    sError = "Error al verificar datos de los INPC"
    oAdapt.Fill(oDs, "RecargosActualizaciones")
    If oDs.Tables("RecargosActualizaciones").Rows.Count > 0 Then
      oRs = oDs.Tables("RecargosActualizaciones").Rows(0)
      dINPC = oRs("Indice")
      sMesINPC = modACE_Comun.pffFecha(fINPC, "FMA", True)
    Else
      If boBuscarINPC Then
        sError = "Error al abrir los INPC desde la base de datos, buscando el último INPC"
        oAdapt.Dispose()
        oDs.Dispose()
        ' The fallback takes the latest month on or before the requested one with a nonzero index,
        ' so a later month is never used.
        sSql = "SELECT TOP 1 * FROM RecargosActualizaciones WHERE (RecargosActualizaciones.Mes <= " & modACE_Comun.pffFecha_Busq(fMesINPC, False) & " AND RecargosActualizaciones.Indice <> 0) ORDER BY RecargosActualizaciones.Mes DESC"
        oAdapt = New OleDbDataAdapter(sSql, cnnTT)
        oAdapt.MissingSchemaAction = MissingSchemaAction.AddWithKey
        oDs = New DataSet
        sError = "Error al cargar los INPC desde la base de datos, buscando el último INPC"
        oAdapt.Fill(oDs, "RecargosActualizaciones")
        If oDs.Tables("RecargosActualizaciones").Rows.Count > 0 Then
          oRs = oDs.Tables("RecargosActualizaciones").Rows(0)
          dINPC = oRs("Indice")
          ' The message reports the month taken from the row found, not the month requested.
          sMesINPC = modACE_Comun.pffFecha(CDate(oRs("Mes")), "FMA", True)
          sSql = "No se encontró registrado el I.N.P.C. correspondiente al mes de " & modACE_Comun.pffFecha(fINPC, "FMA", True) & ", se utilizará el último I.N.P.C. registrado,"
          sSql &= " el cual corresponde al mes de " & sMesINPC
          MsgBox(sSql, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Tablas de INPC")

        End If
      End If
    End If
TerminaFuncion:
    oAdapt.Dispose()
    oDs.Dispose()
    oAdapt = Nothing
    oDs = Nothing
    oRs = Nothing
    Return dINPC
SalirError:
    ' Any runtime error shows the last text set in sError, which names the step that was running,
    ' and returns 0.
    MsgBox(sError & vbCrLf & "Error # " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Tablas de INPC")
    Return 0
  End Function
#End Region

End Module

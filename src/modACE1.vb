''' <summary>
''' Compacts a database file through the ACE1 COM library (ACE1.dll in the application folder),
''' writing the output as a timestamped .md_ file under Respaldos\Sistema\Contabilidad. The steps
''' run in order: confirm the DLL exists, pick an unused output name, then create ACE1.Funciones. If
''' that class is reported as unregistered, the DLL is registered with regsvr32 and creation is
''' tried once more. Each early exit shows a message box and returns True; otherwise the result is
''' whatever the library's own pfdDB_Compactar returns.
''' </summary>
Module modACE1

    Public Function pfdDB_Compactar(ByVal sArchivoOrigen As String, ByVal sContraseña As String, ByVal sTitulo As String) As Boolean
        Dim oFunciones As Object, nCont As Integer, sArchIn As String
        sArchIn = AP_Ubicacion & "ACE1.dll"
        If Not My.Computer.FileSystem.FileExists(sArchIn) Then
            MsgBox("No se puede localizar la librería para compactar la base de datos, será necesario que descargue una nueva actualización del programa", MsgBoxStyle.Critical, "ZenroRel")
            Return True
        Else
            Dim sArchOut As String, sCarpOut As String, sNombreArchOut As String, E1 As Exception, E2 As Exception
            Threading.Thread.Sleep(2000)
            sCarpOut = pfwPath_DirFuente(AP_Ubicacion)
            sNombreArchOut = pfwPath_Archivo(sArchivoOrigen, False)
            pfwPath_DirVerif(sCarpOut)
            sCarpOut += "Respaldos\Sistema\Contabilidad\"
            pfwPath_DirVerif(sCarpOut)
            ' The first candidate name is the source file's base name plus a date stamp from
            ' pffFecha, for example Conta_<stamp>.md_.
            sArchOut = sCarpOut & sNombreArchOut & "_" & pffFecha(Now, "FSA", True) & ".md_"
            nCont = 0
            ' On a clash, suffixes 00, 01, … are tried, and the stamp is recomputed on each pass.
            ' The loop stops once nCont passes 1000.
            While My.Computer.FileSystem.FileExists(sArchOut)
                sArchOut = sCarpOut & sNombreArchOut & "_" & pffFecha(Now, "FSA", True) & "_" & Format(nCont, "00") & ".md_"
                nCont += 1
                If nCont > 1000 Then Exit While
            End While
            ' The file still exists here only if every suffixed attempt also clashed.
            If My.Computer.FileSystem.FileExists(sArchOut) Then
                MsgBox("No ha sido posible compactar el archivo seleccionado, el archivo de respaldo ya existe" & vbCrLf & "Archivo: " & sArchOut, MsgBoxStyle.Critical, sTitulo)
                Return True
            Else
                Try
                    oFunciones = New ACE1.Funciones
                Catch E1
                    ' The unregistered-class case is recognised by text in the exception message,
                    ' in either Spanish or English, or by the CLASSNOTREG code.
                    If InStr(E1.Message, "Clase no registrada", CompareMethod.Text) > 0 OrElse InStr(E1.Message, "Class not registered", CompareMethod.Text) > 0 OrElse InStr(E1.Message, "CLASSNOTREG", CompareMethod.Text) > 0 Then
                        sNombreArchOut = "regsvr32 """ & AP_Ubicacion & "ACE1.dll" & """"
                        Shell(sNombreArchOut, AppWinStyle.NormalFocus, False)
                        ' Shell is called with Wait set to False, so it returns at once; this
                        ' pause gives regsvr32 time to finish before the retry.
                        Threading.Thread.Sleep(2000)
                        Try
                            oFunciones = New ACE1.Funciones
                        Catch E2
                            MsgBox("Error al compactar la base de datos" & vbCrLf & E2.Message, MsgBoxStyle.Critical, "ZenroRel")
                            Return True
                        End Try
                    Else
                        MsgBox("Error al compactar la base de datos" & vbCrLf & E1.Message, MsgBoxStyle.Critical, "ZenroRel")
                        Return True
                    End If
                End Try
                ' oFunciones is Object, so this call is late-bound.
                If oFunciones.pfdDB_Compactar(sArchivoOrigen, sArchOut, sContraseña, sTitulo) Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

End Module

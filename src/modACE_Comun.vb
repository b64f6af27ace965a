' Provides shared helpers: an INI reader and writer that works on plain text lines, with chunking
' so long values span several keys; queries for the Windows version, a drive's serial number, size
' and type, and CPU speed and vendor; registry lookups for a DAO folder; and string cleanup and
' number parsing. INI calls flow through pfwIni_Ruta to resolve the file, pfwIni_Lineas to load it
' and bound the section, pfwIni_Clave to find the key, then the Get/Write pair, which pfwIni_Leer,
' pfwIni_Guardar and the group functions wrap. Each INI call rereads the file, and each write
' rewrites all of it, so no state is kept between calls. Many system queries use On Error Resume
' Next and fall back to their starting values when a call raises.
Imports Microsoft.Win32

Partial Module modACE_Comun

    Public gsTexto As String

    ''---------------------------------------------------------------------------------------------------------
    ''Win API ---
    ' kernel32 no existe en Linux (Mono): lectura y escritura de archivos INI con las mismas reglas que
    ' GetPrivateProfileString/WritePrivateProfileString. Grupo y clave sin distinguir mayúsculas; el valor
    ' sin espacios a los lados ni comillas que lo encierren; clave Nothing borra el grupo, valor Nothing
    ' borra la clave. Un nombre sin carpeta (como "ACExpress.ini") va a la carpeta de Windows en Windows;
    ' aquí a la carpeta de configuración del usuario (~/.config).
    Private Function pfwIni_Ruta(lpFileName As String) As String
        ' A name containing either kind of slash is treated as already having a folder and is used
        ' as given, whether relative or absolute; only a bare file name is redirected.
        If lpFileName.IndexOfAny(New Char() {"\"c, "/"c}) >= 0 Then Return lpFileName
        Dim sCarpeta As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        ' ApplicationData is the default, and any platform that does not report Unix replaces it
        ' with the Windows folder.
        If Environment.OSVersion.Platform <> PlatformID.Unix Then sCarpeta = Environment.GetFolderPath(Environment.SpecialFolder.Windows)
        ' CreateDirectory does nothing when the folder exists, and it keeps a first write under a
        ' fresh profile from failing for a missing folder.
        System.IO.Directory.CreateDirectory(sCarpeta)
        Return System.IO.Path.Combine(sCarpeta, lpFileName)
    End Function
    ''' <summary>
    ''' Returns every line of the file, or an empty list if the file is missing. Through its ByRef
    ''' outputs it also gives iGrupo, the index of the matching header (-1 if none), and iFin, the
    ''' index of the next header or the line count. Example: for the lines [A], x=1, [B], y=2, group
    ''' B gives iGrupo 2 and iFin 4, and group A gives 0 and 2. Only the first matching header
    ''' counts, so a later section with the same name is never seen.
    ''' </summary>
    Private Function pfwIni_Lineas(lpFileName As String, lpApplicationName As String, ByRef iGrupo As Integer, ByRef iFin As Integer) As List(Of String)
        Dim sRuta As String = pfwIni_Ruta(lpFileName)
        Dim aLineas As New List(Of String)
        If System.IO.File.Exists(sRuta) Then aLineas.AddRange(System.IO.File.ReadAllLines(sRuta))
        ' iFin starts at the line count, so a section that is last in the file runs to its final
        ' line.
        iGrupo = -1 : iFin = aLineas.Count
        For i As Integer = 0 To aLineas.Count - 1
            Dim sLinea As String = aLineas(i).Trim()
            ' A line is a header only if, once trimmed, it starts with [ and contains a ]
            ' somewhere; any text after the first ] is ignored.
            If sLinea.StartsWith("[") AndAlso sLinea.Contains("]") Then
                ' Once the group has been found, the next header of any name closes it.
                If iGrupo >= 0 Then iFin = i : Exit For
                ' The name between [ and the first ] is trimmed and compared ignoring case, so "[
                ' Datos ]" matches "datos".
                If String.Compare(sLinea.Substring(1, sLinea.IndexOf("]") - 1).Trim(), lpApplicationName, True) = 0 Then iGrupo = i
            End If
        Next
        Return aLineas
    End Function
    ''' <summary>
    ''' Searches only the lines strictly between the header and iFin. It returns the index of the
    ''' first line whose text before its first = equals the key, trimmed and ignoring case, and -1
    ''' otherwise. It returns -1 at once when the group is missing. A line with no = or starting
    ''' with = is never matched.
    ''' </summary>
    Private Function pfwIni_Clave(aLineas As List(Of String), iGrupo As Integer, iFin As Integer, lpKeyName As String) As Integer
        If iGrupo < 0 Then Return -1
        For i As Integer = iGrupo + 1 To iFin - 1
            Dim iIgual As Integer = aLineas(i).IndexOf("=")
            If iIgual > 0 AndAlso String.Compare(aLineas(i).Substring(0, iIgual).Trim(), lpKeyName, True) = 0 Then Return i
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Returns 1 once the whole list has been written back, and 0 if reading, resolving the path or
    ''' writing raises. The file is rewritten even when nothing changed, such as when deleting a key
    ''' that does not exist.
    ''' </summary>
    Private Function WritePrivateProfileString(lpApplicationName As String, lpKeyName As String, lpString As String, lpFileName As String) As Integer
        Try
            Dim iGrupo, iFin As Integer
            Dim aLineas As List(Of String) = pfwIni_Lineas(lpFileName, lpApplicationName, iGrupo, iFin)
            If lpKeyName Is Nothing Then
                ' Removes the header and every line up to the next header, including comments and
                ' blank lines in that span.
                If iGrupo >= 0 Then aLineas.RemoveRange(iGrupo, iFin - iGrupo)
            Else
                Dim iClave As Integer = pfwIni_Clave(aLineas, iGrupo, iFin, lpKeyName)
                If lpString Is Nothing Then
                    ' Only the first matching line is removed; a duplicate key later in the same
                    ' section stays.
                    If iClave >= 0 Then aLineas.RemoveAt(iClave)
                ElseIf iClave >= 0 Then
                    ' The line is rebuilt from the caller's spelling of the key with no spaces
                    ' around =, so the stored key's case may change. The value gets no quotes, so
                    ' leading or trailing spaces in it are lost when read back.
                    aLineas(iClave) = lpKeyName & "=" & lpString
                ElseIf iGrupo >= 0 Then
                    ' Después de la última línea con contenido del grupo
                    While iFin - 1 > iGrupo AndAlso aLineas(iFin - 1).Trim() = "" : iFin -= 1 : End While
                    ' iFin was moved back over trailing blank lines so the gap before the next
                    ' section stays after the new key. Example: header at 0, x=1 at 1, a blank at
                    ' 2 and the next header at 3; iFin goes from 3 to 2 and the key is inserted at
                    ' 2.
                    aLineas.Insert(iFin, lpKeyName & "=" & lpString)
                Else
                    ' A missing group becomes a new section appended at the end of the file, with
                    ' no blank line before it.
                    aLineas.Add("[" & lpApplicationName & "]")
                    aLineas.Add(lpKeyName & "=" & lpString)
                End If
            End If
            ' The path is resolved again here, so the folder check also repeats for the write.
            System.IO.File.WriteAllLines(pfwIni_Ruta(lpFileName), aLineas)
            Return 1
        Catch
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Returns the length of the text placed in lpReturnedString, which holds at most nSize - 1
    ''' characters, as with the Win32 call. The default, trimmed on the right only, is used when the
    ''' file, group or key is missing or reading raises; a Nothing default gives an empty string.
    ''' </summary>
    Private Function GetPrivateProfileString(lpApplicationName As String, lpKeyName As String, lpDefault As String, ByRef lpReturnedString As String, nSize As Integer, lpFileName As String) As Integer
        Dim sValor As String = If(lpDefault, "").TrimEnd()
        Try
            Dim iGrupo, iFin As Integer
            Dim aLineas As List(Of String) = pfwIni_Lineas(lpFileName, lpApplicationName, iGrupo, iFin)
            Dim iClave As Integer = pfwIni_Clave(aLineas, iGrupo, iFin, lpKeyName)
            If iClave >= 0 Then
                sValor = aLineas(iClave).Substring(aLineas(iClave).IndexOf("=") + 1).Trim()
                ' One pair of matching outer quotes, double or single, is stripped after the trim,
                ' so 'abc' gives abc. A value with a quote on one side only keeps it, and so does
                ' a single quote character.
                If sValor.Length > 1 AndAlso (sValor(0) = """"c Or sValor(0) = "'"c) AndAlso sValor(sValor.Length - 1) = sValor(0) Then sValor = sValor.Substring(1, sValor.Length - 2)
            End If
        Catch
        End Try
        ' With the 1024 passed by pfwIni_Leer, a 1500-character value is cut to 1023.
        If sValor.Length > nSize - 1 Then sValor = sValor.Substring(0, nSize - 1)
        lpReturnedString = sValor
        Return sValor.Length
    End Function

    Private Declare Function FindExecutable Lib "shell32.dll" Alias "FindExecutableA" (lpFile As String, lpDirectory As String, lpResult As String) As Long

    ''' <summary>
    ''' These declarations use the ANSI entry points, and only the drive functions below call them.
    ''' Where the library is absent the call raises, and callers with On Error Resume Next keep
    ''' their starting values.
    ''' </summary>
    Private Declare Function GetVolumeInformation Lib "kernel32" Alias "GetVolumeInformationA" (lpRootPathName As String, lpVolumeNameBuffer As System.Text.StringBuilder, nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, lpFileSystemNameBuffer As System.Text.StringBuilder, nFileSystemNameSize As Integer) As Integer
    Private Declare Function GetDiskFreeSpaceEx Lib "kernel32" Alias "GetDiskFreeSpaceExA" (lpDirectoryName As String, ByRef lpFreeBytesAvailableToCaller As Long, ByRef lpTotalNumberOfBytes As Long, ByRef lpTotalNumberOfFreeBytes As Long) As Long
    Private Declare Function GetDiskFreeSpace Lib "Kernel32" Alias "GetDiskFreeSpaceA" (lpRootPathName As String, ByRef lpSectorsPerCluster As Long, ByRef lpBytesPerSector As Long, ByRef lpNumberOfFreeClusters As Long, ByRef lpTotalNumberOfClusters As Long) As Long
    Private Declare Function GetDriveType Lib "Kernel32" Alias "GetDriveTypeA" (ByVal nDrive As String) As Long


#Region "Win API - Iniciar - Leer"
    '---------------------------------------------------------------------------------------------------------
    Public Function pfwIni_Leer(ByVal sNomArchInicio As String, ByVal sGrupo As String, ByVal sCampo As String, Optional ByVal sDefaultValue As String = "") As String
        '' Leer archivo de iniciación ...
        Dim sCadena As String = Space(1024)
        ' Only the buffer's length is used, as the size limit; the string itself is replaced
        ' through ByRef. Values are therefore capped at 1023 characters, which is why long values
        ' go through pfwIni_GuardarGrupo. A default made only of spaces trims to an empty result.
        Dim iTam As Integer = GetPrivateProfileString(sGrupo, sCampo, sDefaultValue, sCadena, sCadena.Length, sNomArchInicio)
        If iTam > 0 Then
            Return sCadena.Substring(0, iTam)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' With boVeifDatos, the key is read back and the result says whether it equals sValor exactly;
    ''' without it the result is False even when the write worked. A value with outer spaces or
    ''' quotes, or one longer than 1023 characters, reads back differently, so verification fails. A
    ''' Nothing value deletes the key.
    ''' </summary>
    Public Function pfwIni_Guardar(ByVal sNomArchInicio As String, ByVal sProfGrupo As String, ByVal sProfKey As String, ByVal sValor As String, Optional boVeifDatos As Boolean = False) As Boolean
        Dim sDato As String

        WritePrivateProfileString(sProfGrupo, sProfKey, sValor, sNomArchInicio)

        If boVeifDatos Then
            sDato = pfwIni_Leer(sNomArchInicio, sProfGrupo, sProfKey, "")
            Return (sDato = sValor)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Splits sValor into chunks of iBufferPP characters stored under sProfKey, then sProfKey_1,
    ''' sProfKey_2 and so on, which pfwIni_LeerGrupo joins back together. Example: 2500 characters
    ''' with iBufferPP 1000 go to Key (1-1000), Key_1 (1001-2000) and Key_2 (2001-2500), and then
    ''' Key_3 is deleted.
    ''' </summary>
    Public Function pfwIni_GuardarGrupo(ByVal sNomArchInicio As String, ByVal sProfGrupo As String, ByVal sProfKey As String, ByVal sValor As String, ByVal iBufferPP As Integer, Optional ByVal boVeifDatos As Boolean = True) As Boolean
        '' Ini, leer variables grandes de mas de 1024 caracteres
        '' segundo ... variables con multjlinea ...

        Dim sDato As String

        Dim sTxt, sProfKey_n As String
        Dim iPos As Long
        Dim iInd As Long

        iPos = 1
        iInd = 0
        While iPos <= sValor.Length
            sTxt = Mid(sValor, iPos, iBufferPP)
            If iInd = 0 Then
                sProfKey_n = sProfKey
            Else
                ' Suffixes have no padding (_1, _10), matching the format pfwIni_LeerGrupo reads.
                sProfKey_n = sProfKey & "_" & Format(iInd, "0")
            End If

            WritePrivateProfileString(sProfGrupo, sProfKey_n, sTxt, sNomArchInicio)

            sDato = pfwIni_Leer(sNomArchInicio, sProfGrupo, sProfKey_n, "")

            ' The position advances by the length actually read back, not by iBufferPP, so text
            ' cut off by the 1023 cap is written again in the next chunk.
            iPos = iPos + sDato.Length
            iInd = iInd + 1

            ' The cap stops at 101 chunks, Key plus Key_1 to Key_100, the same range
            ' pfwIni_LeerGrupo reads. It also ends the loop if a chunk reads back empty and iPos
            ' stops moving.
            If iInd > 100 Then Exit While
        End While

        ' Clears the first unused suffix so older, longer values leave no trailing chunks behind.
        If iInd = 0 Then WritePrivateProfileString(sProfGrupo, sProfKey, "", sNomArchInicio)
        ' An empty value skips the loop, so Key is set to empty and Math.Max makes the deleted
        ' suffix _1 rather than _0. Only one suffix is deleted, but the reader stops at the first
        ' empty suffix, so leftovers beyond it are never joined. For example, an old Key_5 is
        ' ignored once Key_2 is gone.
        WritePrivateProfileString(sProfGrupo, sProfKey & "_" & Format(Math.Max(iInd, 1), "0"), Nothing, sNomArchInicio)

        If boVeifDatos Then
            ' Verification compares the joined text with the input, so a chunk that lost outer
            ' spaces or quotes makes the result False.
            sDato = pfwIni_LeerGrupo(sNomArchInicio, sProfGrupo, sProfKey, "")
            Return (sDato = sValor)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the base key joined with the suffixed chunks. _0 is probed but may be empty, because
    ''' the writer starts its suffixes at _1. Reading stops at the first empty suffix after _0 and
    ''' never goes past _100.
    ''' </summary>
    Public Function pfwIni_LeerGrupo(ByVal sNomArchInicio As String, ByVal sGrupo As String, ByVal sCampo As String, Optional ByVal sDefaultValue As String = "") As String
        Dim sTxt As String
        Dim sOut As String
        Dim i As Integer

        ' Only the base key uses the caller's default; suffix reads use an empty default, so a
        ' missing suffix reads as empty.
        sOut = pfwIni_Leer(sNomArchInicio, sGrupo, sCampo, sDefaultValue)
        For i = 0 To 100
            sTxt = pfwIni_Leer(sNomArchInicio, sGrupo, sCampo & "_" & Format(i, "0"), "")
            If sTxt = "" Then
                If i > 0 Then Exit For
            Else
                sOut = sOut & sTxt
            End If
        Next

        Return sOut
    End Function
#End Region

#Region "VErsiones Windows"

    Public Function pfw_Vista() As Boolean
        ' Major version 6 or above covers Vista and every later release, including 10.
        Return (Environment.OSVersion.Version.Major >= 6)

    End Function

    Public Function pfw_VersionWXP() As Boolean
        ' The exact complement of pfw_Vista, so 2000 (5.0) also counts.
        Return (Environment.OSVersion.Version.Major < 6)
    End Function

    Public Function pfw_VersionW95() As Boolean
        ' Version 4.0 is shared by the Windows 95 and NT 4.0 branches of pfw_VersionWin, and the
        ' platform is not checked, so both give True.
        Return (Environment.OSVersion.Version.Major = 4) And (Environment.OSVersion.Version.Minor = 0)
    End Function

    ''' <summary>
    ''' Maps the platform and the major and minor version to a display name; for example, NT 6.1
    ''' gives "Windows 7". NT 5.x or 6.x minors that are not listed, and platforms outside the
    ''' listed cases, leave the result empty rather than "Unknown".
    ''' </summary>
    Public Function pfw_VersionWin() As String
        Dim sOut As String = ""

        Select Case Environment.OSVersion.Platform
            Case PlatformID.Win32S
                sOut = "Windows 3.1"
            Case PlatformID.Win32Windows
                Select Case Environment.OSVersion.Version.Minor
                    Case 0
                        sOut = "Windows 95"
                    Case 10
                        sOut = "Windows 98"
                    Case 90
                        sOut = "Windows ME"
                    Case Else
                        sOut = "Unknown"
                End Select

            Case PlatformID.Win32NT
                Select Case Environment.OSVersion.Version.Major
                    Case 3
                        sOut = "Windows NT 3.51"
                    Case 4
                        sOut = "Windows NT 4.0"
                    Case 5
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                sOut = "Windows 2000"
                            Case 1
                                sOut = "Windows XP"
                            Case 2
                                sOut = "Windows 2003"
                            Case Else
                        End Select
                    Case 6
                        Select Case Environment.OSVersion.Version.Minor
                            Case 0
                                sOut = "Windows Vista"
                            Case 1
                                sOut = "Windows 7"
                            Case 2
                                sOut = "Windows 8"
                            Case 3
                                sOut = "Windows 8.1"
                            Case Else
                        End Select
                    Case 10
                        ' Major 10 with minor 0 gives "Windows 10"; any other minor gives "Windows
                        ' 10 +".
                        If Environment.OSVersion.Version.Minor = 0 Then
                            sOut = "Windows 10"
                        Else
                            sOut = "Windows 10 +"
                        End If
                    Case Else
                        sOut = "Unknown"
                End Select


            Case PlatformID.WinCE
                sOut = "Windows CE"
            Case PlatformID.Unix
                sOut = "Unix"
            Case PlatformID.MacOSX
                sOut = "MacOS"
            Case PlatformID.Xbox
                sOut = "Xbox"
        End Select

        Return sOut
    End Function

#End Region

#Region "CPU, HDD ..."

    Public Function pfw_HDD_Local() As String
        Dim sTmp As String
        Dim sOut As String
        Dim i As Integer

        sTmp = Environment.SystemDirectory
        i = InStr(sTmp, "\", CompareMethod.Text)
        ' Keeps the system directory up to and including its first backslash, so
        ' C:\Windows\system32 gives C:\. With no backslash, InStr returns 0 and Mid with length 0
        ' gives an empty string.
        sOut = Mid(sTmp, 1, i)
        Return sOut
    End Function

    ''' <summary>
    ''' Returns the volume serial number. It returns 0 when GetVolumeInformation fails, since iNumSerie
    ''' starts at 0.
    ''' </summary>
    Public Function pfw_HDD_Num(ByVal sUnidad As String) As Long
        Dim bVersionWXP As Boolean
        Dim iBufferSize As Integer
        Dim sBuffer As System.Text.StringBuilder
        Dim iNumSerie, iLongMaxNombre, iBanderasSistema As Integer
        Dim iTamSistemaArchivos As Integer
        Dim sSistemaArchivos As System.Text.StringBuilder

        bVersionWXP = pfw_VersionWXP()
        ' Both buffers are 255 characters on versions below 6 and 1024 otherwise. The names
        ' written into them are discarded, and only the serial number is used.
        iBufferSize = IIf(bVersionWXP, 255, 1024)

        sBuffer = New System.Text.StringBuilder(iBufferSize)
        iTamSistemaArchivos = iBufferSize
        sSistemaArchivos = New System.Text.StringBuilder(iTamSistemaArchivos)
        Dim i As Long = GetVolumeInformation(sUnidad, sBuffer, iBufferSize, iNumSerie, iLongMaxNombre, iBanderasSistema, sSistemaArchivos, iTamSistemaArchivos)

        ' The API fills a signed Integer, so a serial with its top bit set comes back as a
        ' negative Long.
        Return iNumSerie
    End Function

    Public Function pfw_HDD_Tamanyo_GB(ByVal sUnidad As String) As Double
        On Error Resume Next
        Dim d As IO.DriveInfo

        Dim iBytesTotal, iBytesFree As Long
        Dim i, j As Long

        Dim nSectorsPerCluster As Long
        Dim nBytesPerSector As Long
        Dim nNumberOfFreeClusters As Long
        Dim nTotalNumberOfClusters As Long


        Dim iTam As Double = 0

        ' Drive names are matched exactly, so "C:\" can match but "C:" cannot. An error while
        ' reading TotalSize is resumed past, leaving iTam at 0 and moving on to the API fallbacks.
        For Each d In My.Computer.FileSystem.Drives
            If d.Name = sUnidad Then
                iTam = CDbl(d.TotalSize) / 1024 / 1024 / 1024
                Exit For
            End If
        Next
        If iTam <= 0 Then
            i = GetDiskFreeSpaceEx(sUnidad, iBytesFree, iBytesTotal, j)
            If i > 0 Then
                iTam = iBytesTotal / 1024 / 1024 / 1024
            Else
                i = GetDiskFreeSpace(sUnidad, nSectorsPerCluster, nBytesPerSector, nNumberOfFreeClusters, nTotalNumberOfClusters)
                ' Size is total clusters times bytes per sector times sectors per cluster, in
                ' units of 1024^3 bytes. Example: 1,000,000 clusters of 8 sectors of 512 bytes
                ' give about 3.81.
                iTam = nTotalNumberOfClusters / 1024 / 1024 / 1024 * nBytesPerSector * nSectorsPerCluster
            End If
        End If

        Return iTam
    End Function

    Public Function pfw_HDD_Tipo(ByVal sUnidad As String) As Integer
        On Error Resume Next
        Dim iTipoUnidad As Long
        ' A UNC path starting with \\ is reported as 4, remote, without calling the API. Otherwise
        ' the first three characters, such as "C:\", are used as the root. A call that raises
        ' leaves 0.
        If Mid(sUnidad, 1, 2) = "\\" Then
            iTipoUnidad = 4
        Else
            iTipoUnidad = GetDriveType(Mid(sUnidad, 1, 3))
        End If

        'http://msdn.microsoft.com/en-gb/library/aa364939(VS.85).aspx
        '' DRIVE_REMOVABLE 	2 	The drive can be removed from the drive. This includes devices such as compact flash and sc cards.
        '' DRIVE_REMOTE 	4 	The drive is a remote (network) drive. To determine the name of the remote computer and shared resource, call the WNetGetConnection function.
        ''0 	The drive type cannot be determined.
        ''1 	The root path is invalid; for example, there is no volume mounted at the path.
        'DRIVE_FIXED 	3 	The disk can not be removed from the drive.
        'DRIVE_CDROM 	5 	The drive is a CD-ROM drive.
        'DRIVE_RAMDISK 	6 	The drive is a RAM disk.
        Return iTipoUnidad
    End Function

    ''' <summary>
    ''' Uses the same classification as pfw_HDD_Tipo, but returns whether the drive is remote and
    ''' passes the type out through iTipoUnidad.
    ''' </summary>
    Public Function pfw_HDD_Red(ByVal sUnidad As String, ByRef iTipoUnidad As Long) As Boolean
        On Error Resume Next

        If Mid(sUnidad, 1, 2) = "\\" Then
            iTipoUnidad = 4
            Return True
        Else
            iTipoUnidad = GetDriveType(Mid(sUnidad, 1, 3))
            ' Any type above 9 is forced to 4, so it counts as a network drive.
            If iTipoUnidad > 9 Then iTipoUnidad = 4
            Return (iTipoUnidad = 4)
        End If
    End Function

    ''' <summary>
    ''' Reads the ~MHz value of the first processor. The result is 0 when the key or value is
    ''' missing or anything raises, because CLng of Nothing is 0 and iOut starts at 0.
    ''' </summary>
    Public Function pfw_CPU_MHz() As Long
        On Error Resume Next
        Dim sKeyPath As String = "HARDWARE\DESCRIPTION\System\CentralProcessor\0"
        Dim sKeyField As String = "~MHz"
        Dim k As RegistryKey
        Dim iOut As Long = 0

        'Abrir la rama de registro
        k = Registry.LocalMachine.OpenSubKey(sKeyPath, False)

        'comprobar si existe la clave
        If Not k Is Nothing Then
            'Si existe, comprobar si el valor existe --------------------------------------------
            iOut = CLng(k.GetValue(sKeyField))
        End If
        k.Close()

        Return iOut
    End Function

    Public Function pfw_CPU_ProcL() As Long
        On Error Resume Next
        Dim sKeyPath As String = "HARDWARE\DESCRIPTION\System\CentralProcessor\0"
        Dim sKeyField As String = "VendorIdentifier"
        Dim k As RegistryKey
        Dim sOut As String
        Dim iOut As Long = 0

        'Abrir la rama de registro
        k = Registry.LocalMachine.OpenSubKey(sKeyPath, False)

        'comprobar si existe la clave
        If Not k Is Nothing Then
            'Si existe, comprobar si el valor existe --------------------------------------------
            sOut = UCase(k.GetValue(sKeyField))
            sOut = Replace(sOut, "Authentic", "", , , CompareMethod.Text)
            sOut = Replace(sOut, "Genuine", "", , , CompareMethod.Text)
            If InStr(1, sOut, "AMD", CompareMethod.Text) > 0 Then
                iOut = 2
            Else
                If InStr(1, sOut, "INTEL", CompareMethod.Text) > 0 Then
                    iOut = 1
                Else
                    If InStr(1, sOut, "PENTIUM", CompareMethod.Text) > 0 Then
                        iOut = 3
                    Else
                        If InStr(1, sOut, "IBM", CompareMethod.Text) > 0 Then
                            iOut = 4
                        Else
                            iOut = 5
                        End If
                    End If
                End If
            End If
        End If
        k.Close()
        Return iOut
    End Function

#End Region

#Region "Path's Visual"


    ''' <summary>
    ''' Returns a folder ending in a backslash, trying in order: the parent folder of dao350.dll
    ''' registered under Wow6432Node (64-bit systems only), the parent of the path under the 32-bit
    ''' Shared Tools key, CommonFilesDir plus Microsoft Shared\DAO\, then the x86 common program
    ''' files folder plus the same subfolder. The last two create the folder if it is missing. An
    ''' empty string means every source gave nothing.
    ''' </summary>
    Public Function pfwd_DAO() As String
        '' DAO
        On Error Resume Next
        Dim sKeyPath As String = "SOFTWARE\Wow6432Node\Microsoft\Shared Tools\dao350.dll"
        Dim sKeyField As String = "Path"
        Dim sOut As String
        Dim k As RegistryKey
        sOut = ""

        ''Datos de 64 bits --> Software de 32 bits que funciona bien ...
        If Environment.Is64BitOperatingSystem Then
            k = Registry.LocalMachine.OpenSubKey(sKeyPath, False)
            If Not k Is Nothing Then
                sOut = k.GetValue(sKeyField)
                k.Close()
                If sOut <> "" Then
                    ' GetParentPath drops the file name, so X:\Shared\DAO\dao350.dll gives
                    ' X:\Shared\DAO, and the next line puts the backslash back.
                    sOut = My.Computer.FileSystem.GetParentPath(sOut)
                    If Mid(sOut, sOut.Length, 1) <> "\" Then sOut = sOut & "\"
                End If
            End If
        End If

        If sOut = "" Then
            sKeyPath = "SOFTWARE\Microsoft\Shared Tools\Dao350"
            sKeyField = "Path"
            k = Registry.LocalMachine.OpenSubKey(sKeyPath, False)
            If Not k Is Nothing Then
                sOut = k.GetValue(sKeyField)
                k.Close()
                If sOut <> "" Then
                    sOut = My.Computer.FileSystem.GetParentPath(sOut)
                    If Mid(sOut, sOut.Length, 1) <> "\" Then sOut = sOut & "\"
                End If
            End If
        End If

        If sOut = "" Then
            sKeyPath = "SOFTWARE\Microsoft\Windows\CurrentVersion"
            sKeyField = "CommonFilesDir"
            k = Registry.LocalMachine.OpenSubKey(sKeyPath, False)
            If Not k Is Nothing Then
                sOut = k.GetValue(sKeyField)
                If Mid(sOut, sOut.Length, 1) <> "\" Then sOut = sOut & "\"
                sOut = sOut & "Microsoft Shared\DAO\"
                k.Close()
                If My.Computer.FileSystem.DirectoryExists(sOut) = False Then
                    My.Computer.FileSystem.CreateDirectory(sOut)
                End If
            End If
        End If

        If sOut = "" Then
            sOut = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFilesX86)
            If sOut <> "" Then
                If Mid(sOut, sOut.Length, 1) <> "\" Then sOut = sOut & "\"
                sOut = sOut & "Microsoft Shared\DAO\"
                If My.Computer.FileSystem.DirectoryExists(sOut) = False Then
                    My.Computer.FileSystem.CreateDirectory(sOut)
                End If
            End If
        End If

        Return sOut
    End Function

#End Region

#Region "pfw_Txt..."

    Public Function CS_QuitarEspacios(sTxt As String) As String
        On Error Resume Next

        Dim sOut As String
        ' Removes every space, CR and LF, including ones inside the text, so "12 34" gives "1234";
        ' tabs are kept.
        sOut = Replace(sTxt, " ", "")
        sOut = Replace(sOut, vbCr, "")
        sOut = Replace(sOut, vbLf, "")
        Return sOut
    End Function

    Public Function CS_QuitarGuiones(sTxt As String) As String
        On Error Resume Next

        Dim sOut As String
        ' Example: "AB-12_3 4" gives "AB1234".
        sOut = Replace(sTxt, "-", "")
        sOut = Replace(sOut, "_", "")
        sOut = Replace(sOut, " ", "")
        Return sOut
    End Function

    Public Function CS_QuitarAcentos(sTxt As String) As String
        On Error Resume Next

        Dim sOut As String
        ' Only vowels with an acute accent are mapped; ñ, ü and grave accents are left as they
        ' are.
        sOut = Replace(sTxt, "á", "a")
        sOut = Replace(sOut, "é", "e")
        sOut = Replace(sOut, "í", "i")
        sOut = Replace(sOut, "ó", "o")
        sOut = Replace(sOut, "ú", "u")
        sOut = Replace(sOut, "Á", "A")
        sOut = Replace(sOut, "É", "E")
        sOut = Replace(sOut, "Í", "I")
        sOut = Replace(sOut, "Ó", "O")
        sOut = Replace(sOut, "Ú", "U")

        Return sOut
    End Function

    Public Function CS_QuitarSaltos(sTxt As String) As String
        On Error Resume Next

        Dim sOut As String
        ' Each CRLF pair becomes one space first, so a Windows line break does not turn into two
        ' spaces; any lone CR or LF left then becomes one space.
        sOut = Replace(sTxt, vbCrLf, " ", , , CompareMethod.Text)
        sOut = sOut.Replace(ControlChars.Cr, " ")
        sOut = sOut.Replace(ControlChars.Lf, " ")
        sOut = sOut.Replace(vbCr, " ").Replace(vbLf, " ")
        Return sOut
    End Function

    Public Function CS_QuitarChrEsp(sTxt As String, boVerifNoVacio As Boolean) As String
        On Error Resume Next

        Dim sOut As String
        Dim i, ik As Integer

        sOut = Replace(sTxt, vbCrLf, " ", , , CompareMethod.Text)
        sOut = sOut.Replace(ControlChars.Cr, " ").Replace(ControlChars.Lf, " ")

        ' Codes 1 to 32 cover the control characters from 1 to 31 and the space itself, so tabs
        ' and other control characters become spaces.
        For i = 1 To 32
            sOut = sOut.Replace(Chr(i), " ")
        Next

        sOut = sOut.Replace("|", " ")

        ik = 0
        ' Each pass halves every run of spaces, so five spaces become three, then two, then one. A
        ' run of n spaces needs about log2(n) passes, far below the cap.
        While InStr(sOut, "  ", CompareMethod.Text) > 0
            sOut = sOut.Replace("  ", " ")
            ik = ik + 1
            If ik > 100 Then Exit While
        End While

        sOut = sOut.Trim()

        ' With boVerifNoVacio, a result that is blank becomes "-", so the caller never gets an
        ' empty field.
        If boVerifNoVacio AndAlso sOut = "" Then sOut = "-"

        Return sOut
    End Function

    Public Function CS_Trim(sTxt As String) As String
        On Error Resume Next

        Dim sOut As String

        Dim iPos, i As Integer
        ' Only tab, LF, CR and space are trimmed from both ends. iPos is a 0-based index into the
        ' string but is passed to 1-based Mid, hence iPos + 1. Example: " " & vbTab & "ab" &
        ' vbCrLf gives "ab", and an empty, Nothing or all-blank input gives "".
        iPos = Len(sTxt)
        For i = 0 To Len(sTxt) - 1
            If (Asc(sTxt(i)) <> 9) And (Asc(sTxt(i)) <> 10) And (Asc(sTxt(i)) <> 32) And (Asc(sTxt(i)) <> 13) Then
                iPos = i
                Exit For
            End If
        Next

        If iPos < Len(sTxt) Then
            sOut = Mid(sTxt, iPos + 1)

            iPos = Len(sOut)
            For i = Len(sOut) - 1 To 0 Step -1
                iPos = i + 1
                If (Asc(sOut(i)) <> 9) And (Asc(sOut(i)) <> 10) And (Asc(sOut(i)) <> 32) And (Asc(sOut(i)) <> 13) Then
                    Exit For
                End If
            Next

            sOut = Mid(sOut, 1, iPos)
        Else
            sOut = ""
        End If

        Return sOut
    End Function

    Public Function CS_CuentaCar(ByVal sTxt As String, ByVal ch As Char) As Integer
        ' Counts exact, case-sensitive matches of ch.
        Return sTxt.Count(Function(ByVal c As Char) c = ch)
    End Function

#End Region

#Region "ENVIA OK"
    Public Function CS_In(ByVal sValor As Object, ParamArray sVarifcacion() As Object) As Boolean
        On Error Resume Next
        Dim i As Long
        ' Uses VB's late-bound = on the runtime types. A comparison that raises is resumed past
        ' with bIgual still False, so that candidate simply does not match. With no candidates,
        ' the loop body never runs and the result is False.
        For i = LBound(sVarifcacion) To UBound(sVarifcacion)
            Dim bIgual As Boolean = False
            bIgual = (sValor = sVarifcacion(i))
            If bIgual Then Return True
        Next

        Return False
    End Function

    Public Function CS_SoloNumeros(sTexto As String) As String
        'Esta función elimina de una cadena de texto un listado de caracteres presente en ella
        Dim strALLOWABLE_CHARS As String = "0123456789"
        Dim strOutput As String = ""
        Dim strCurrentChar As Char
        Dim iLen As Integer = sTexto.Length
        For i As Integer = 1 To iLen
            strCurrentChar = Mid(sTexto, i, 1)
            ' Keeps only the digits 0-9 in order, dropping signs and separators, so "-1.234,5"
            ' gives "12345".
            If Not strALLOWABLE_CHARS.IndexOf(strCurrentChar) < 0 Then strOutput = strOutput & Mid(sTexto, i, 1)
        Next
        Return strOutput
    End Function

    ''' <summary>
    ''' Keeps the digits, '.' and '%' and reports through its flags: boTieneOp is set by any of + -
    ''' ( ) * / ^ or by a second '.' or '%', and boChrNoValidos by any other character. Example:
    ''' "12.5+3" gives "12.53" with boTieneOp True and boChrNoValidos False.
    ''' </summary>
    Public Function CS_Numerico(sTexto As String, ByRef boTieneOp As Boolean, ByRef boChrNoValidos As Boolean) As String
        'Esta función elimina de una cadena de texto un listado de caracteres presente en ella
        Dim strALLOWABLE_CHARS As String = "0123456789.%"
        Dim strALLOWABLE_OP As String = "+-()*/^"

        Dim strOutput As String = ""
        Dim strCurrentChar As Char
        Dim boPuntElec As Boolean = False
        Dim boPuntMili As Boolean = False

        boTieneOp = False
        boChrNoValidos = False
        For i As Integer = 1 To sTexto.Length
            strCurrentChar = Mid(sTexto, i, 1)
            If Not strALLOWABLE_CHARS.IndexOf(strCurrentChar) < 0 Then
                strOutput = strOutput & Mid(sTexto, i, 1)
                If CStr(strCurrentChar) = "." Then
                    If boPuntElec Then boTieneOp = True
                    boPuntElec = True
                ElseIf CStr(strCurrentChar) = "%" Then
                    If boPuntMili Then boTieneOp = True
                    boPuntMili = True
                End If
            Else
                If Not strALLOWABLE_OP.IndexOf(strCurrentChar) < 0 Then
                    boTieneOp = True
                Else
                    boChrNoValidos = True
                End If
            End If
        Next

        Return strOutput
    End Function


    Public Function CS_Numero(sTexto As String) As Double
        On Error Resume Next
        Dim iOut As Double

        sTexto = sTexto.Replace("$", "")
        sTexto = sTexto.Replace("'", "")
        sTexto = sTexto.Replace(",", "")
        sTexto = sTexto.Replace(" ", "")

        ' Any parenthesis makes the value negative, as in accounting notation, so "($1,234.50)"
        ' gives -1234.5.
        If sTexto.IndexOf("("c) >= 0 Then
            sTexto = sTexto.Replace("(", "")
            sTexto = sTexto.Replace(")", "")
            sTexto = sTexto.Trim()
            sTexto = "-" & sTexto
        End If

        ' An empty string, a lone "-" or anything IsNumeric rejects gives 0. Since commas were
        ' removed, "12,5" parses as 125.
        If sTexto = "-" Or sTexto = "" Or Not IsNumeric(sTexto) Then sTexto = "0"
        iOut = CDbl(sTexto)
        Return iOut
    End Function


    Public Function CS_AllowChars(sTexto As String, sAllowChars As String) As Boolean
        'Esta función confirma que una cadena de texto solo contiene carecteres de una lista
        Dim strCurrentChar As Char
        Dim iLen As Integer = sTexto.Length

        For i As Integer = 1 To iLen
            strCurrentChar = Mid(sTexto, i, 1)
            ' The check is case-sensitive and stops at the first character not in sAllowChars; an
            ' empty sTexto gives True.
            If sAllowChars.IndexOf(strCurrentChar) < 0 Then Return False
        Next
        Return True
    End Function

#End Region


End Module

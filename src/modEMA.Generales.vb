' Normalizes account codes against the catalog mask AP_CC_Formato, reads and writes the company
' record, switches the open fiscal year, and loads, activates and imports digital certificates
' kept in EM_CSD. The data routines share the OleDb connection cnnEMA. pfrEM_DataSet feeds both
' pfrEM_Campo and pfrEM_Campo_Guardar, and pfrEM_CSD_Carga copies certificates from pfrCFDI_CSD
' into EM_CSD. Most functions trap errors with On Error GoTo L0, show a MsgBox, and return True,
' Nothing or "" to report the failure, so a Boolean result of False means success. Option Compare
' Text makes the string comparisons and InStr searches here case-insensitive.
Option Compare Text

Imports System.Data.OleDb

Partial Module modEMA
#Region "Variables Globales"
#End Region

#Region "Funciones Generales"

    ''' <summary>
    ''' Returns the account split into the mask's blocks, joined by hyphens, each block uppercased
    ''' and, where the mask allows, left-padded with zeros. Returns "" for empty input, for more
    ''' blocks than the mask, or for a block longer than its mask block. In those error cases a
    ''' message is shown when boMostrarError is set, and with boMostrarCancel a Cancel answer sets
    ''' boCancelado to True.
    ''' </summary>
    Public Function pfrEMA_CCF(sCuenta As String, _
                               Optional boMostrarError As Boolean = True, _
                               Optional boQuitarChrSobra As Boolean = False, _
                               Optional boMostrarCancel As Boolean = False, _
                               Optional ByRef boCancelado As Boolean = False) As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim sCuACE() As String
        Dim sCuGen() As String
        Dim sCuSAT() As String
        Dim sCadena As String
        Dim sNivel As String
        Dim iPos As Integer

        ' Nothing or "" returns "" before the mask is consulted.
        If sCuenta Is Nothing OrElse sCuenta = "" Then
            sCuenta = ""
            Return ""
        End If

        'Los guiones se suponeque estan siempre bien
        sCuenta = Replace(sCuenta, " ", "-")
        ' With the line above, spaces and commas become block separators, so "101 01" and "101,01"
        ' are both read as "101-01".
        sCuenta = Replace(sCuenta, ",", "-")

        'Cuando la cuenta no tiene mascara se la ponemos
        If sCuenta.Length > 1 And AP_CC_Formato.Length > 1 AndAlso InStr(sCuenta, "-") = 0 Then
            ' Masking an unseparated account: sCuentaTodo is the mask with its hyphens removed.
            ' Trailing zeros beyond that length are dropped first. Example: mask "999-99" gives
            ' "99999" (5), and input "1010100" has the tail "00", so it is cut to "10101".
            Dim sCuentaTodo As String = Replace(AP_CC_Formato, "-", "")
            If (sCuenta.Length > sCuentaTodo.Length AndAlso Mid(sCuenta, sCuentaTodo.Length + 1) = StrDup(sCuenta.Length - sCuentaTodo.Length, "0")) Then
                sCuenta = Mid(sCuenta, 1, sCuentaTodo.Length)
            Else
                sCuenta = sCuenta
            End If
            ' Hyphens are inserted only when the length matches the mask exactly. Each insertion
            ' uses the mask's own hyphen position, and the account grows by one character per
            ' hyphen just as the mask does, so the positions stay aligned. Example: "10101" with
            ' mask "999-99" gets a hyphen at position 4 and becomes "101-01".
            If sCuenta.Length = sCuentaTodo.Length Then
                iPos = InStr(AP_CC_Formato, "-")
                While iPos > 0
                    sCuenta = Mid(sCuenta, 1, iPos - 1) & "-" & Mid(sCuenta, iPos)
                    iPos = InStr(iPos + 1, AP_CC_Formato, "-")
                    ' Stops once the next mask hyphen lies past the end of the account built so
                    ' far.
                    If iPos > 0 And iPos > sCuenta.Length Then Exit While
                End While
            End If
        End If

        'Hay que verificar que no haya mas bloques de los que el usuario indico para el formato de las cuentas.
        'Si se guardara así se tendrian que cambiar todas las posiciones por lo que hay que cancelarlo
        sCuACE = Split(AP_CC_Formato, "-") 'Formato de la cuenta
        ' Still no hyphen here means the length did not match the mask. The digits are cut by mask
        ' block lengths instead, and once the input runs out the mask's own block text is
        ' appended. Example: mask "000-00-000" and "10101" give "101", then "-01", then "-000".
        If InStr(sCuenta, "-") = 0 Then
            'Cuando solamente hay numeros se los agregamos
            i = sCuACE(0).Length
            sCadena = Mid(sCuenta, 1, i)
            For j = 1 To sCuACE.Length - 1
                If sCuenta.Length > i Then
                    sCadena &= "-" & Mid(sCuenta, i + 1, sCuACE(j).Length)
                    i += sCuACE(j).Length
                Else
                    sCadena &= "-" & sCuACE(j)
                End If
            Next
            sCuenta = sCadena
        End If
        sCuGen = Split(sCuenta, "-") 'Catalogo original
        ' More blocks than the mask allows cannot be mapped to mask positions, so the account is
        ' rejected with "".
        If sCuGen.Length > sCuACE.Length Then
            If boMostrarError Then
                If boMostrarCancel Then
                    If MsgBox("El formato de la cuenta es incorrecto no pueden existir mas bloques que la cantidad de bloques en el formato de de la cuenta (" & sCuenta & ") que en el formato del catálogo (" & AP_CCF_Txt & "), favor de verificar...", vbOKCancel + vbCritical, "Catálgo de Cuentas") = vbCancel Then
                        boCancelado = True
                    End If
                Else
                    MsgBox("El formato de la cuenta es incorrecto no pueden existir mas bloques que la cantidad de bloques en el formato de de la cuenta (" & sCuenta & ") que en el formato del catálogo (" & AP_CCF_Txt & "), favor de verificar...", vbCritical, "Catálgo de Cuentas")
                End If
            End If
            Return ""
        End If

        'Verifica que los bloques tengan la cantidad de caracteres
        ReDim sCuSAT(sCuACE.Length - 1)
        ' Missing trailing blocks are added as "" so the loop below visits every mask block. An
        ' empty block can then be zero-filled from its mask block.
        If sCuACE.Length > sCuGen.Length Then
            j = sCuGen.Length
            ReDim Preserve sCuGen(sCuACE.Length - 1)
            For k = j To sCuGen.Length - 1
                sCuGen(k) = ""
            Next
        End If
        For i = 0 To sCuGen.Length - 1
            ' A block longer than its mask block rejects the whole account, even if earlier blocks
            ' were valid.
            If sCuGen(i).Length > sCuACE(i).Length Then
                If boMostrarError Then
                    If boMostrarCancel Then
                        If MsgBox("El bloque # " & i + 1 & " tiene mas caracteres de los permitidos en el formato de la cuenta (" & AP_CCF_Txt & "), favor de verificar...", vbOKCancel + vbCritical, "Catálgo de Cuentas") = vbCancel Then
                            boCancelado = True
                        End If
                    Else
                        MsgBox("El bloque # " & i + 1 & " tiene mas caracteres de los permitidos en el formato de la cuenta (" & AP_CCF_Txt & "), favor de verificar...", vbCritical, "Catálgo de Cuentas")
                    End If
                End If
                Return ""
            End If
            'Empieza a ver si tienen un 1er digito con ceros
            sCuSAT(i) = ""
            ' Zero padding is counted from the first "0" in the mask block that falls within the
            ' missing positions. Example: mask block "0000" with "12" finds "0" at j=1 and pads
            ' 4-2-1+1 = 2 zeros, giving "0012". Mask block "9900" with "12" finds no "0" in
            ' positions 1–2, so the block stays "12".
            If sCuGen(i).Length < sCuACE(i).Length Then
                'Ya lo lleno con ceros abajo
                'pero el SAT necesita que se solicite y se envíen todos los datos.
                For j = 1 To sCuACE(i).Length - sCuGen(i).Length
                    If Mid(sCuACE(i), j, 1) = "0" Then
                        sCuSAT(i) = StrDup(sCuACE(i).Length - sCuGen(i).Length - j + 1, "0")
                        Exit For
                    End If
                Next
            End If
            sCuSAT(i) = sCuSAT(i) & UCase(sCuGen(i))
            If sCuGen(i) = "" Then
                If Not AP_CCF_SinSubCta Then
                    sCuGen(i) = "0"
                End If
            End If
        Next

        'Regresa las cuentas separadas por guiones
        Return Join(sCuSAT, "-")
    End Function

    ''' <summary>
    ''' Loads the whole Empresa table into fresh objects that replace both ByRef arguments. Returns
    ''' False on success, or True after showing the error message.
    ''' </summary>
    Public Function pfrEM_DataSet(ByRef adapterEMA_EM As OleDbDataAdapter, ByRef dsEMA_EM As DataSet) As Boolean
        Dim iClv As Integer
        Dim sSQL As String
        Dim sMsj As String

        On Error GoTo L0

        sMsj = "Error al verificar datos de la empresa"

        sSQL = "Select * FROM Empresa"

        adapterEMA_EM = New OleDbDataAdapter(sSQL, cnnEMA)
        ' AddWithKey loads the primary key into the DataTable, which the callers' Rows.Find(1)
        ' depends on.
        adapterEMA_EM.MissingSchemaAction = MissingSchemaAction.AddWithKey 'Asigna los Primary Key
        dsEMA_EM = New DataSet
        adapterEMA_EM.Fill(dsEMA_EM, "Empresa")

        Return False

L0:
        If Err.Number <> 0 Then
            sMsj = sMsj & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsj, vbInformation, "Datos de la Empresa")
        Return True
    End Function

    ''' <summary>
    ''' Switches the open year by closing the current company and reopening it for lEjercicio. The
    ''' company name and the AP_DBus_EMA and AP_DBg_EMA values are captured first and then passed to
    ''' pfrEMS_AbrirEjercicio. sFormNoCerrar is handed to pfrEMA_Cerrar. Returns True on any
    ''' failure.
    ''' </summary>
    Public Function pfrEM_CambiaEjercicio(lEjercicio As Long, boActSEM As Boolean, Optional sFormNoCerrar As String = "-") As Boolean
        Dim sMsj As String
        Dim sUsu As String
        Dim sEmp As String
        Dim sArchivo As String
        Dim sGUID As String

        On Error GoTo L0

        sMsj = "Error al cambiar el ejercicio de la empresa"

        sEmp = frmAP_Menu.txEmpresa.Text
        sArchivo = AP_DBus_EMA
        sGUID = AP_DBg_EMA

        ' A True result from the close stops the switch before any reopening is attempted.
        If pfrEMA_Cerrar(False, sFormNoCerrar) Then Return True

        ' If reopening reports failure, pfrEMA_Cerrar_Total runs before True is returned.
        If pfrEMS_AbrirEjercicio(sEmp, lEjercicio, sArchivo, sGUID, 0, False, "", True, False) Then
            pfrEMA_Cerrar_Total()
            Return True
        End If

        Return False 'No hubo error

L0:
        If Err.Number <> 0 Then
            sMsj = sMsj & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsj, vbInformation, "Datos de la Empresa")
        Return True ' hubo error
    End Function

    ''' <summary>
    ''' Returns one column of the Empresa row whose key is 1, or "" when loading fails. A missing
    ''' row or an unknown column name raises an error that reaches L0, which shows the message and
    ''' returns "".
    ''' </summary>
    Public Function pfrEM_Campo(sCampo As String) As String
        Dim adapterEMA_EM As OleDbDataAdapter
        Dim dsEMA_EM As DataSet
        Dim sMsj As String
        Dim drEMA_EM As DataRow

        On Error GoTo L0

        sMsj = "Error al verificar datos de la empresa"

        ' These instances are replaced by pfrEM_DataSet through its ByRef parameters.
        adapterEMA_EM = New OleDbDataAdapter
        dsEMA_EM = New DataSet

        If pfrEM_DataSet(adapterEMA_EM, dsEMA_EM) Then Return ""
        If dsEMA_EM Is Nothing Then Return ""

        'Ubica el registro de la tabla de relativo a Empresa una sola línea
        drEMA_EM = dsEMA_EM.Tables("Empresa").Rows.Find(1)

        ' Find returns Nothing when no row has key 1, so accessing Item then raises an error
        ' handled at L0.
        Return drEMA_EM.Item(sCampo)

L0:
        If Err.Number <> 0 Then
            sMsj = sMsj & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsj, vbInformation, "Datos de la Empresa")
        Return "" 'Hubo Error
    End Function

    ''' <summary>
    ''' Writes sDato into column sCampo of the Empresa row with key 1 and saves it. Returns False on
    ''' success and True on any failure, including a missing row.
    ''' </summary>
    Public Function pfrEM_Campo_Guardar(sCampo As String, sDato As String) As Boolean
        Dim adapterEMA_EM As OleDbDataAdapter
        Dim dsEMA_EM As DataSet
        Dim sMsj As String
        Dim drEMA_EM As DataRow
        Dim cmlEM As OleDbCommandBuilder

        On Error GoTo L0

        sMsj = "Error al verificar datos de la empresa"

        adapterEMA_EM = New OleDbDataAdapter
        dsEMA_EM = New DataSet

        If pfrEM_DataSet(adapterEMA_EM, dsEMA_EM) Then Return True
        If dsEMA_EM Is Nothing Then Return True

        'Ubica el registro de la tabla de la empresa
        drEMA_EM = dsEMA_EM.Tables("Empresa").Rows.Find(1)
        ' The command builder lets Update generate the UPDATE statement from the adapter's SELECT,
        ' so it must exist before Update is called.
        cmlEM = New OleDbCommandBuilder(adapterEMA_EM)

        drEMA_EM.BeginEdit()
        drEMA_EM.Item(sCampo) = sDato
        drEMA_EM.EndEdit()
        adapterEMA_EM.Update(dsEMA_EM, "Empresa")
        dsEMA_EM.AcceptChanges()

        Return False 'No hubo error

L0:
        If Err.Number <> 0 Then
            sMsj = sMsj & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsj, vbInformation, "Datos de la Empresa")
        Return True 'Hubo error
    End Function

    ''' <summary>
    ''' IdCSD_Act below 1 selects the rows flagged active, using -1, the value the activation
    ''' routines write. Otherwise the row with that id is selected. Example: 0 gives "WHERE (CSD_Act
    ''' = -1)", and 7 gives "WHERE (IdCSD = 7)".
    ''' </summary>
    Public Function pfrEM_CSD_DataSet(ByRef adapterEMA_CSD As OleDbDataAdapter, ByRef dsEMA_CSD As DataSet, ByRef IdCSD_Act As Long) As Boolean
        Dim sSQL As String
        Dim sMsj As String

        On Error GoTo L0

        sMsj = "Error al verificar datos del Certifiado del Sello Digital"

        sSQL = "Select * FROM EM_CSD WHERE ("
        If IdCSD_Act < 1 Then
            sSQL &= "CSD_Act = -1)"
        Else
            sSQL &= "IdCSD = " & IdCSD_Act & ")"
        End If

        adapterEMA_CSD = New OleDbDataAdapter(sSQL, cnnEMA)
        adapterEMA_CSD.MissingSchemaAction = MissingSchemaAction.AddWithKey 'Asigna los Primary Key
        dsEMA_CSD = New DataSet
        adapterEMA_CSD.Fill(dsEMA_CSD, "EM_CSD")

        Return False

L0:
        If Err.Number <> 0 Then
            sMsj = sMsj & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsj, vbInformation, "Datos del CSD")
        Return True 'Hunbo error
    End Function

    ''' <summary>
    ''' Selects certificates by serial number. OleDb binds "?" by position, so the parameter name is
    ''' only a label, and a Nothing serial is sent as "".
    ''' </summary>
    Public Function pfrEM_CSD_DataSet2(ByRef adapterEMA_CSD As OleDbDataAdapter, ByRef dsEMA_CSD As DataSet, ByRef sNoCertificado As String) As Boolean
        Dim sSQL As String
        Dim sMsj As String

        On Error GoTo L0

        sMsj = "Error al verificar datos del Certifiado del Sello Digital"

        sSQL = "Select * FROM EM_CSD WHERE (CSD_Serie = ?)"

        adapterEMA_CSD = New OleDbDataAdapter(sSQL, cnnEMA)
        adapterEMA_CSD.SelectCommand.Parameters.AddWithValue("@CSD_Serie", If(sNoCertificado, ""))
        adapterEMA_CSD.MissingSchemaAction = MissingSchemaAction.AddWithKey 'Asigna los Primary Key
        dsEMA_CSD = New DataSet
        adapterEMA_CSD.Fill(dsEMA_CSD, "EM_CSD")

        Return False

L0:
        If Err.Number <> 0 Then
            sMsj = sMsj & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsj, vbInformation, "Datos del CSD")
        Return True 'Hubo error
    End Function

    ''' <summary>
    ''' Loads every certificate with an explicit column list. Active rows hold -1 and inactive rows
    ''' 0, so the ascending sort on CSD_Act puts active certificates first.
    ''' </summary>
    Public Function pfrEM_CSD_DataSet3(ByRef adapterEMA_CSD As OleDbDataAdapter, ByRef dsEMA_CSD As DataSet) As Boolean
        Dim sSQL As String
        Dim sMsj As String

        On Error GoTo L0

        sMsj = "Error al verificar datos del Certifiado del Sello Digital"

        sSQL = "SELECT EM_CSD.IdCSD, EM_CSD.CSD_Act, EM_CSD.CSD_Tipo, " &
                "EM_CSD.CSD_Serie, EM_CSD.CSD_Inicio, EM_CSD.CSD_Fin, " &
                "EM_CSD.EM_RFC, EM_CSD.CSD_UsoLlave, EM_CSD.CSD_UsoExtLlave, " &
                "EM_CSD.CSD_CP_Corr, EM_CSD.CSD_CP_Llave, EM_CSD.CSD_CP_RFC, " &
                "EM_CSD.CSD_Cer, EM_CSD.CSD_Key, EM_CSD.CSD_Clave"
        sSQL &= " FROM EM_CSD"
        sSQL &= " ORDER BY EM_CSD.CSD_Act, EM_CSD.CSD_Serie, EM_CSD.CSD_Inicio"

        adapterEMA_CSD = New OleDbDataAdapter(sSQL, cnnEMA)
        adapterEMA_CSD.MissingSchemaAction = MissingSchemaAction.AddWithKey 'Asigna los Primary Key
        dsEMA_CSD = New DataSet
        adapterEMA_CSD.Fill(dsEMA_CSD, "EM_CSD")

        Return False

L0:
        If Err.Number <> 0 Then
            sMsj = sMsj & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsj, vbInformation, "Datos del CSD")
        Return True 'Hubo error
    End Function

    ''' <summary>
    ''' Makes IdCSD_Act the active certificate. First CSD_Act is cleared on every other row, then -1
    ''' is set on the chosen row. When both statements succeed, only rows with that id stay flagged.
    ''' </summary>
    Public Function pfrEM_CSD_Activo(ByRef IdCSD_Act As Long) As Boolean
        Dim sMsj As String
        Dim sSQL As String

        On Error GoTo L0

        sMsj = "Error al verificar datos del Certifiado del Sello Digital"

        sSQL = "UPDATE EM_CSD SET CSD_Act = 0 WHERE (IdCSD <> " & IdCSD_Act & ")"

        Dim cmlEM_CertA As New OleDbCommand
        cmlEM_CertA = New OleDbCommand(sSQL, cnnEMA)
        cmlEM_CertA.ExecuteNonQuery()

        sSQL = "UPDATE EM_CSD SET CSD_Act = -1 WHERE (IdCSD = " & IdCSD_Act & ")"

        cmlEM_CertA = New OleDbCommand(sSQL, cnnEMA)
        cmlEM_CertA.ExecuteNonQuery()

        Return False ' No hubo error

L0:
        If Err.Number <> 0 Then
            sMsj = sMsj & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsj, vbInformation, "Datos del CSD")
        Return True 'Hubo error
    End Function

    ''' <summary>
    ''' Same two-step activation, keyed by serial number. A Nothing serial is sent as "" in both
    ''' statements.
    ''' </summary>
    Public Function pfrEM_CSD_Activo2(ByRef sNoCertificado As String) As Boolean
        Dim sMsj As String
        Dim sSQL As String

        On Error GoTo L0

        sMsj = "Error al verificar datos del Certifiado del Sello Digital"

        sSQL = "UPDATE EM_CSD SET CSD_Act = 0 WHERE (CSD_Serie <> ?)"

        Dim cmlEM_CertA As New OleDbCommand
        cmlEM_CertA = New OleDbCommand(sSQL, cnnEMA)
        cmlEM_CertA.Parameters.AddWithValue("@CSD_Serie", If(sNoCertificado, ""))
        cmlEM_CertA.ExecuteNonQuery()

        sSQL = "UPDATE EM_CSD SET CSD_Act = -1 WHERE (CSD_Serie = ?)"

        cmlEM_CertA = New OleDbCommand(sSQL, cnnEMA)
        cmlEM_CertA.Parameters.AddWithValue("@CSD_Serie", If(sNoCertificado, ""))
        cmlEM_CertA.ExecuteNonQuery()

        Return False ' No hubo error

L0:
        If Err.Number <> 0 Then
            sMsj = sMsj & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsj, vbInformation, "Datos del CSD")
        Return True 'Hubo error
    End Function

    ''' <summary>
    ''' Builds one Certificados object. A non-empty serial takes precedence, and an empty one
    ''' selects by IdCSD_Act instead. An empty result makes Rows(0) raise an error, so the function
    ''' shows the message and returns Nothing. The stored CSD_Cer and CSD_Key values are passed with
    ''' item.bCer and item.bKey to pfrEM_CSD_CreaCSD, and file locations are left blank.
    ''' </summary>
    Public Function pfrEM_CSD(ByRef IdCSD_Act As Long, ByRef sNoCertificado As String) As Certificados
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim dr As DataRow
        Dim sSQL As String
        Dim sMsj As String

        On Error GoTo L0

        sMsj = "Error al verificar datos del Certifiado del Sello Digital"

        sSQL = "Select * FROM EM_CSD WHERE (CSD_Serie = ?)"
        If String.IsNullOrEmpty(sNoCertificado) Then sSQL = "Select * FROM EM_CSD WHERE (IdCSD = " & IdCSD_Act & ")"

        da = New OleDbDataAdapter(sSQL, cnnEMA)
        If Not String.IsNullOrEmpty(sNoCertificado) Then da.SelectCommand.Parameters.AddWithValue("@CSD_Serie", sNoCertificado)
        da.MissingSchemaAction = MissingSchemaAction.AddWithKey 'Asigna los Primary Key
        ds = New DataSet
        da.Fill(ds, "EM_CSD")

        dr = ds.Tables("EM_CSD").Rows(0)
        Dim item As New Certificados
        item.Id = dr("IdCSD")
        item.TipoCer = dr("CSD_Tipo")
        item.Serie = dr("CSD_Serie")
        item.InicioVigencia = dr("CSD_Inicio")
        item.FinVigencia = dr("CSD_Fin")
        item.UbicCer = ""
        item.UbicKey = ""
        item.Contrasena = dr("CSD_Clave")
        item.eFirmaGuardada = False
        item.ContrasenaGuardada = True
        item.Activo = dr("CSD_Act")
        item.UsoCer = dr("CSD_UsoLlave")
        item.UsoExtCer = dr("CSD_UsoExtLlave")
        item.VerificaRfcCer = dr("CSD_CP_RFC")
        item.VerificaClavePrivada = dr("CSD_CP_Llave")
        item.VerificaContrasena = dr("CSD_CP_Corr")
        pfrEM_CSD_CreaCSD(dr("CSD_Cer"), dr("CSD_Key"), item.bCer, item.bKey)

        Return item

L0:
        If Err.Number <> 0 Then
            sMsj = sMsj & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsj, vbInformation, "Datos del CSD")
        Return Nothing 'Hubo error
    End Function

    ''' <summary>
    ''' Returns the 'Fiel' certificates whose CSD_Fin is later than now, newest start date first.
    ''' The date literal comes from pffFecha_Busq. Unlike the single-row overload, the raw CSD_Cer
    ''' and CSD_Key values go directly into item.cer and item.key. Returns an empty list when
    ''' nothing matches and Nothing on error.
    ''' </summary>
    Public Function pfrEM_CSD() As List(Of Certificados)
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim dr As DataRow
        Dim sSQL As String
        Dim sMsj As String

        On Error GoTo L0

        sMsj = "Error al verificar datos del Certificado del Sello Digital"

        sSQL = String.Format("SELECT * FROM EM_CSD WHERE (CSD_Tipo = 'Fiel' AND CSD_Fin > {0}) ORDER BY CSD_Inicio DESC", pffFecha_Busq(Now, False))

        da = New OleDbDataAdapter(sSQL, cnnEMA)
        da.MissingSchemaAction = MissingSchemaAction.AddWithKey 'Asigna los Primary Key
        ds = New DataSet
        da.Fill(ds, "EM_CSD")

        Dim item As New Certificados
        Dim lista As New List(Of Certificados)
        For Each dr In ds.Tables("EM_CSD").Rows
            ' A new instance per row is needed, because reusing one object would make every list
            ' entry the same object.
            item = New Certificados
            item.Id = dr("IdCSD")
            item.TipoCer = dr("CSD_Tipo")
            item.Serie = dr("CSD_Serie")
            item.InicioVigencia = dr("CSD_Inicio")
            item.FinVigencia = dr("CSD_Fin")
            item.UbicCer = ""
            item.UbicKey = ""
            item.Contrasena = dr("CSD_Clave")
            item.eFirmaGuardada = False
            item.ContrasenaGuardada = True
            item.Activo = dr("CSD_Act")
            item.UsoCer = dr("CSD_UsoLlave")
            item.UsoExtCer = dr("CSD_UsoExtLlave")
            item.VerificaRfcCer = dr("CSD_CP_RFC")
            item.VerificaClavePrivada = dr("CSD_CP_Llave")
            item.VerificaContrasena = dr("CSD_CP_Corr")
            item.cer = dr("CSD_Cer")
            item.key = dr("CSD_Key")
            lista.Add(item)
        Next
        Return lista

L0:
        If Err.Number <> 0 Then
            sMsj = sMsj & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
        End If
        MsgBox(sMsj, vbInformation, "Datos del CSD")
        Return Nothing 'Hubo error
    End Function

    ''' <summary>
    ''' Imports certificates from pfrCFDI_CSD into EM_CSD, inserting only serials not already
    ''' stored. A Nothing or empty list exits without touching the database. sMsj is updated before
    ''' each step, so the Catch message names the step that failed, and the first failure ends the
    ''' loop.
    ''' </summary>
    Public Sub pfrEM_CSD_Carga()
        Dim CSDs As List(Of Certificados)
        Dim da As OleDbDataAdapter
        Dim ds As DataSet
        Dim dr As DataRow
        Dim sSQL As String
        Dim sMsj As String
        Dim CerAct As Boolean

        CSDs = pfrCFDI_CSD()
        If CSDs Is Nothing OrElse CSDs.Count < 1 Then Exit Sub

        Try

            For Each item As Certificados In CSDs

                sMsj = String.Format("Verificando el certificado {0}", item.Serie)

                sSQL = "SELECT * FROM EM_CSD WHERE (CSD_Serie = ?)"

                da = New OleDbDataAdapter(sSQL, cnnEMA)
                da.SelectCommand.Parameters.AddWithValue("@CSD_Serie", If(item.Serie, ""))
                ds = New DataSet
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da.Fill(ds, "EM_CSD")

                ' An existing serial is left unchanged, so rerunning the import adds no
                ' duplicates.
                If ds.Tables("EM_CSD").Rows.Count > 0 Then
                Else
                    sMsj = "Error al guardar una nueva la solicitud de descarga masiva al SAT"

                    ' The builder generates the INSERT used by Update from this adapter's
                    ' single-table SELECT.
                    Dim cmlEM_CSD As OleDbCommandBuilder = New OleDbCommandBuilder(da)
                    dr = ds.Tables("EM_CSD").NewRow
                    dr.BeginEdit()
                    dr.Item("CSD_Tipo") = item.TipoCer
                    dr.Item("CSD_Serie") = item.Serie
                    dr.Item("CSD_Inicio") = item.InicioVigencia
                    dr.Item("CSD_Fin") = item.FinVigencia
                    dr.Item("CSD_Clave") = item.Contrasena
                    dr.Item("CSD_Act") = item.Activo
                    dr.Item("CSD_UsoLlave") = item.UsoCer
                    dr.Item("CSD_UsoExtLlave") = item.UsoExtCer
                    dr.Item("CSD_CP_RFC") = item.VerificaRfcCer
                    dr.Item("CSD_CP_Llave") = item.VerificaClavePrivada
                    dr.Item("CSD_CP_Corr") = item.VerificaContrasena
                    dr.Item("CSD_Cer") = item.cer
                    dr.Item("CSD_Key") = item.key
                    dr.EndEdit()
                    ds.Tables("EM_CSD").Rows.Add(dr)
                    da.Update(ds, "EM_CSD")
                    ds.AcceptChanges()
                End If
            Next

        Catch ex As Exception
            sMsj = sMsj & "Error: " & ex.Message
            MsgBox(sMsj, vbCritical, "Certificados")
        End Try
    End Sub


#End Region

End Module

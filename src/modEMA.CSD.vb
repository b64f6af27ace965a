Imports System.Data.OleDb
Imports System.IO
Imports ZenroRel.modACE_Comun
Imports ZenroRel.modDef

Partial Module modEMA

#Region "CSD"

	''' <summary>
	''' Returns the most recent e.Firma record from EM_CSD as a Certificados object with the
	''' certificate and key bytes decoded in memory, or Nothing when the table holds no such row or
	''' any step raises an error.
	''' </summary>
	Public Function pfrEM_eFirma_Actual() As Certificados
		'20170906 Claro fecha de vencimiento del certificado válido
		On Error GoTo Error_Handler

		Dim cstrError As String = "Error al verificar datos del Certificado del Sello Digital"

		' Sorting by CSD_Fin descending puts the certificate with the latest expiry date first, so
		' Rows(0) is the one chosen whether or not it is marked active.
		Dim sSQL As String = "SELECT * FROM EM_CSD " &
							"WHERE (CSD_Tipo = 'Fiel') " &
							"ORDER BY CSD_Fin DESC"
		'Creamos el Adapter y llenamos con los datos de la tabla EM_CSD
		Dim adptr As New OleDbDataAdapter(sSQL, cnnEMA)
		adptr.MissingSchemaAction = MissingSchemaAction.AddWithKey
		Dim dst As New DataSet()
		adptr.Fill(dst, "EM_CSD")

		' An empty result returns Nothing before any column is read, so callers must test for
		' Nothing rather than for an empty object.
		If dst.Tables("EM_CSD").Rows Is Nothing Then
			Return Nothing
		ElseIf dst.Tables("EM_CSD").Rows.Count < 1 Then
			Return Nothing
		End If

		Dim reg As DataRow = dst.Tables("EM_CSD").Rows(0)
		' The paths stay empty and eFirmaGuardada is False because the certificate lives only in
		' the bCer and bKey byte arrays filled below, not in files; the password comes straight
		' from the stored row.
		Dim objInfo As New Certificados With {
		.Id = reg.Item("IdCSD"),
		.TipoCer = reg.Item("CSD_Tipo"),
		.Serie = reg.Item("CSD_Serie"),
		.InicioVigencia = reg.Item("CSD_Inicio"),
		.FinVigencia = reg.Item("CSD_Fin"),
		.UbicCer = "",
		.UbicKey = "",
		.Contrasena = reg.Item("CSD_Clave"),
		.eFirmaGuardada = False,
		.ContrasenaGuardada = True,
		.Activo = reg.Item("CSD_Act"),
		.UsoCer = reg.Item("CSD_UsoLlave"),
		.UsoExtCer = reg.Item("CSD_UsoExtLlave")}
		With objInfo
			.VerificaRfcCer = reg.Item("CSD_CP_RFC")
			.VerificaClavePrivada = reg.Item("CSD_CP_Llave")
			.VerificaContrasena = reg.Item("CSD_CP_Corr")
		End With
		With objInfo
			' The four-argument overload decodes the stored "||"-separated strings and hands the
			' arrays back through its ByRef parameters into objInfo; a malformed value raises an
			' error that jumps to Error_Handler and yields Nothing.
			pfrEM_CSD_CreaCSD(reg.Item("CSD_Cer"), reg.Item("CSD_Key"), .bCer, .bKey)
		End With

		Return objInfo

Error_Handler:
		' Err.Number is nonzero only for a runtime error, so the number and description are
		' appended to the base message; a deliberate GoTo with no error shows only the base text.
		If Err.Number <> 0 Then cstrError = cstrError & ControlChars.NewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
		MsgBox(cstrError, MsgBoxStyle.Information, "Datos del CSD")
		Return Nothing
	End Function

	''' <summary>
	''' Writes the stored certificate and key to "&lt;folder&gt;\CSD\&lt;certificate number&gt;.cer"
	''' and ".key" and returns the folder path; it has no error handler, so a conversion or IO error
	''' propagates to the caller's handler.
	''' </summary>
	Public Function pfrEM_CSD_CreaCSD(ByVal sNoCertificado As String,
									 ByVal sCSD_Cer As String,
									 ByVal sCSD_Key As String) As String
		' The folder name is appended directly, so AP_Ubicacion is expected to end with a path
		' separator.
		Dim sUbicacion As String = AP_Ubicacion & "CSD\"
		If My.Computer.FileSystem.DirectoryExists(sUbicacion) = False Then _
			My.Computer.FileSystem.CreateDirectory(sUbicacion)
		Dim sRutaCer As String = sUbicacion & sNoCertificado & ".cer"
		Dim sRutaKey As String = sUbicacion & sNoCertificado & ".key"

		'Creamos la lista de Datos para el Certificado
		pfw_Archivo_Eliminar(sRutaCer)
		' Each "||"-separated token is a decimal byte value: "48||130||3" becomes the bytes 48,
		' 130, 3; an empty input or a token outside 0 to 255 makes CInt or CByte throw.
		Dim sArreglo As String() = Split(sCSD_Cer, "||", -1, CompareMethod.Text)
		Dim bArreglo() As Byte = New Byte(sArreglo.Length - 1) {}
		For i As Integer = 0 To sArreglo.Length - 1 Step 1
			bArreglo(i) = CByte(CInt(sArreglo(i)))
		Next
		' Passing False for append overwrites any existing file instead of adding to it.
		My.Computer.FileSystem.WriteAllBytes(sRutaCer, bArreglo, False)

		pfw_Archivo_Eliminar(sRutaKey)
		sArreglo = Split(sCSD_Key, "||", -1, CompareMethod.Text)
		bArreglo = New Byte(sArreglo.Length - 1) {}
		For i As Integer = 0 To sArreglo.Length - 1 Step 1
			bArreglo(i) = CByte(CInt(sArreglo(i)))
		Next
		My.Computer.FileSystem.WriteAllBytes(sRutaKey, bArreglo, False)

		' The returned path ends with a backslash, which is why callers append the certificate
		' number and extension directly.
		Return sUbicacion
	End Function
	''' <summary>
	''' Performs the same "||" decoding as the file-writing overload but only fills bCer and bKey;
	''' the result is always False.
	''' </summary>
	Public Function pfrEM_CSD_CreaCSD(ByVal sCSD_Cer As String,
									 ByVal sCSD_Key As String,
									 ByRef bCer() As Byte,
									 ByRef bKey() As Byte) As Boolean
		'Creamos la lista de Datos para el Certificado
		Dim sArreglo As String() = Split(sCSD_Cer, "||", -1, CompareMethod.Text)
		bCer = New Byte(sArreglo.Length - 1) {}
		For i As Integer = 0 To sArreglo.Length - 1 Step 1
			bCer(i) = CByte(CInt(sArreglo(i)))
		Next
		'Lo mismo el archivo .key
		sArreglo = Split(sCSD_Key, "||", -1, CompareMethod.Text)
		bKey = New Byte(sArreglo.Length - 1) {}
		For i As Integer = 0 To sArreglo.Length - 1 Step 1
			bKey(i) = CByte(CInt(sArreglo(i)))
		Next
		Return False
	End Function
	''' <summary>
	''' Looks up the active certificate, writes its .cer and .key files, and returns their paths,
	''' its certificate number and its password through the ByRef parameters; returns False on
	''' success and True after showing a message when there is no active row or an error occurs.
	''' </summary>
	Public Function pfrEM_CSD_DatosTimbrado(ByRef sArchivoCer As String,
										   ByRef sArchivoKey As String,
										   ByRef sClaveKey As String,
										   ByRef sNoCertificado As String) As Boolean
		'Creamos la lista de Datos para el Certificado
		On Error GoTo Error_Handler

		Dim cstrError As String = "Error al verificar datos del Certifiado del Sello Digital"
		' Declare local variables
		Dim sSQL As String
		Dim adptr As OleDbDataAdapter
		Dim dst As DataSet

		' CSD_Act is compared with -1 because a true Yes/No value is stored as -1 in the database,
		' so only rows flagged active are read.
		sSQL = "SELECT * FROM EM_CSD WHERE (CSD_Act = -1)"
		'Creamos el Adapter y llenamos con los datos de la tabla EM_CSD
		adptr = New OleDbDataAdapter(sSQL, cnnEMA)
		dst = New DataSet()
		adptr.MissingSchemaAction = MissingSchemaAction.AddWithKey
		adptr.Fill(dst, "EM_CSD")

		If dst.Tables("EM_CSD").Rows.Count > 0 Then
			With dst.Tables("EM_CSD").Rows(0)
				sNoCertificado = .Item("CSD_Serie")
				'Creamos el archivo del certificado
				Dim sRuta As String = pfrEM_CSD_CreaCSD(sNoCertificado, .Item("CSD_Cer"), .Item("CSD_Key"))
				sArchivoCer = sRuta & sNoCertificado & ".cer"
				sArchivoKey = sRuta & sNoCertificado & ".key"
				sClaveKey = .Item("CSD_Clave")
			End With
		Else
			' Jumping to the handler with no runtime error means Err.Number is 0, so only this
			' message is shown and the function returns True.
			cstrError = "No existe ningún Cetificado de Sello Digital seleccionado"
			GoTo Error_Handler
		End If

		adptr.Dispose()
		dst.Dispose()

		' Exit Function leaves the Boolean result at its default of False, which callers read as
		' success.
		Exit Function
Error_Handler:
		If Err.Number <> 0 Then cstrError = cstrError & ControlChars.NewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
		MsgBox(cstrError, MsgBoxStyle.Information, "Datos del CSD")
		Return True
	End Function
	''' <summary>
	''' Fills the combo box with one entry per stored certificate, keyed by IdCSD, and reports
	''' through indexAct the position of the active one; returns False on success and True after an
	''' error message.
	''' </summary>
	Public Function pfrEM_CSD(ByRef cb As System.Windows.Forms.ComboBox,
							 ByRef indexAct As Long) As Boolean
		'Esta funcion nada mas esta generando la lista de los certificados con un comboBox
		On Error GoTo Error_Handler

		Dim cstrError As String = "Error al verificar datos del Certifiado del Sello Digital"
		' Declare local variables
		Dim sSQL As String
		Dim adptr As OleDbDataAdapter
		Dim dst As DataSet

		sSQL = "SELECT EM_CSD.* FROM EM_CSD"
		' Ascending CSD_Act places rows stored as -1 (active) before those stored as 0, then newer
		' series and start dates come first within each group.
		sSQL &= " ORDER BY EM_CSD.CSD_Act, EM_CSD.CSD_Serie DESC, EM_CSD.CSD_Inicio DESC"
		'Creamos el Adapter y llenamos con los datos de la tabla EM_CSD
		adptr = New OleDbDataAdapter(sSQL, cnnEMA)
		adptr.MissingSchemaAction = MissingSchemaAction.AddWithKey
		dst = New DataSet()
		adptr.Fill(dst, "EM_CSD")
		Dim lista = New List(Of ComboList)

		' indexAct stays -1 when the table is empty or no row is active, so the caller can tell
		' that no entry should be preselected.
		indexAct = -1
		If dst.Tables("EM_CSD").Rows.Count > 0 Then
			Dim i = 0L
			For Each dr As DataRow In dst.Tables("EM_CSD").Rows
				' Rows stored as "Fiel" are labelled "e.Firma" in the list; any other type is
				' shown as stored.
				Dim sTipo As String = If(dr.Item("CSD_Tipo") = "Fiel", "e.Firma", dr.Item("CSD_Tipo"))
				Dim sName As String = String.Format("{0} {1}, vig. hasta {2}",
													  dr.Item("CSD_Serie"),
													  sTipo,
													  pffFecha(dr.Item("CSD_Fin"), "FC", True))
				lista.Add(New ComboList(dr.Item("IdCSD"), sName))
				' If more than one row is active, the later one in the sorted order overwrites
				' indexAct.
				If dr.Item("CSD_Act") Then indexAct = i

				i += 1
			Next
		End If

		' DisplayMember and ValueMember must match the property names of ComboList for the binding
		' to show the text and return the id.
		cb.DataSource = lista
		cb.DisplayMember = "name"
		cb.ValueMember = "id"
		cb.Visible = True

		Exit Function
Error_Handler:
		If Err.Number <> 0 Then cstrError = cstrError & ControlChars.NewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
		MsgBox(cstrError, MsgBoxStyle.Information, "Datos del CSD")
		Return True
	End Function

#End Region


	''' <summary>
	''' Returns the EM_CValor text stored for the key sCampo in EM_Config, or "" when the key is
	''' missing, the value is NULL, or an error occurs after its message is shown.
	''' </summary>
	Public Function pfrEM_Config(ByVal sCampo As String) As String
		'Devuelve el Valor guardado en EM_Config
		On Error GoTo Error_Handler

		Dim cstrError As String = "Error al verificar datos de la configuración de la empresa"
		' Declare local variables
		Dim sSQL As String
		Dim adptr As OleDbDataAdapter
		Dim dst As DataSet

		' OleDb parameters are positional, so the single "?" takes the first parameter added
		' regardless of its name.
		sSQL = "SELECT * FROM EM_Config " &
			   "WHERE (EM_Config = ?)"
		'Creamos el Adapter y llenamos con los datos de la tabla EM_Config
		adptr = New OleDbDataAdapter(sSQL, cnnEMA)
		' A Nothing key is replaced with "" so the parameter always carries a string value.
		adptr.SelectCommand.Parameters.AddWithValue("EM_Config", If(sCampo, ""))
		dst = New DataSet()
		adptr.MissingSchemaAction = MissingSchemaAction.AddWithKey
		adptr.Fill(dst, "EM_Config")
		Dim sValor As String = ""
		Dim dr As DataRow

		If dst.Tables("EM_Config").Rows.Count > 0 Then
			dr = dst.Tables("EM_Config").Rows(0)
			' A NULL value is turned into "" so the result is never DBNull.
			If IsDBNull(dr.Item("EM_CValor")) = False Then
				sValor = dr.Item("EM_CValor")
			Else
				sValor = ""
			End If
			dr = Nothing
		End If

		adptr.Dispose()
		dst.Dispose()
		adptr = Nothing
		dst = Nothing
		Return sValor

Error_Handler:
		If Err.Number <> 0 Then cstrError = cstrError & ControlChars.NewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
		MsgBox(cstrError, MsgBoxStyle.Information, "Datos de configuración de la empresa")
		Return ""
	End Function
	''' <summary>
	''' Stores sValor under the key sCampo in EM_Config, updating the row if it exists or inserting
	''' it otherwise; returns False on success and True after an error message.
	''' </summary>
	Public Function pfrEM_Config_Guardar(ByVal sCampo As String,
										 ByVal sValor As String) As Boolean
		'Verifica que exista el Valor guardado en EM_Config, de lo contrario, lo genera con el Valor indicado
		On Error GoTo Error_Handler

		Dim cstrError As String = "Error al verificar datos de la configuración de la empresa"
		' Declare local variables
		Dim sSQL As String
		Dim adptr As OleDbDataAdapter
		Dim dst As DataSet

		sSQL = "SELECT * FROM EM_Config " &
			   "WHERE (EM_Config = ?)"
		'Creamos el Adapter y llenamos con los datos de la tabla EM_Config, y creamos el CommandBuilder
		adptr = New OleDbDataAdapter(sSQL, cnnEMA)
		adptr.SelectCommand.Parameters.AddWithValue("EM_Config", If(sCampo, ""))
		dst = New DataSet()
		adptr.MissingSchemaAction = MissingSchemaAction.AddWithKey
		adptr.Fill(dst, "EM_Config")
		' The command builder derives the UPDATE and INSERT commands from the SELECT; it relies on
		' the primary key that AddWithKey loaded into the table schema.
		Dim cb As New OleDbCommandBuilder(adptr)
		Dim dr As DataRow

		If dst.Tables("EM_Config").Rows.Count > 0 Then 'Registro Existe
			dr = dst.Tables("EM_Config").Rows(0)
			dr.BeginEdit()
			dr.Item("EM_CValor") = sValor
			dr.EndEdit()
		Else 'No existe el registro
			' A new row is needed only when the key is missing, so the key column is set here and
			' not in the update branch.
			dr = dst.Tables("EM_Config").NewRow
			dr.BeginEdit()
			dr.Item("EM_Config") = sCampo
			dr.Item("EM_CValor") = sValor
			dr.EndEdit()
			dst.Tables("EM_Config").Rows.Add(dr)
		End If

		' Update sends the one modified or added row to the database through the generated
		' commands.
		adptr.Update(dst, "EM_Config")
		dst.AcceptChanges()
		dr = Nothing
		adptr.Dispose()
		dst.Dispose()
		adptr = Nothing
		dst = Nothing
		Return False

Error_Handler:
		If Err.Number <> 0 Then cstrError = cstrError & ControlChars.NewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
		MsgBox(cstrError, MsgBoxStyle.Information, "Datos de configuración de la empresa")
		pfrEM_Config_Guardar = False
		Return True
		Resume
	End Function
	''' <summary>
	''' Normalizes the global period type and period number, then sets AP_Ejercicio_PerInicio and
	''' AP_Ejercicio_PerFin to the first and last day of the period containing that month within
	''' AP_Ejercicio.
	''' </summary>
	Public Sub pfrEM_Periodo()
		' Type values below 0, or above 6 other than 12, fall back to 0 (the whole year).
		If AP_Ejercicio_PerTipo < 0 Then
			AP_Ejercicio_PerTipo = 0
		ElseIf AP_Ejercicio_PerTipo > 6 And AP_Ejercicio_PerTipo <> 12 Then
			AP_Ejercicio_PerTipo = 0
		End If
		If AP_Ejercicio_Periodo < 1 Or AP_Ejercicio_Periodo > 12 Then
			' For the current year the default is the current month from the 16th on, or in
			' January, and the previous month otherwise: on March 10 it is 2 and on March 20 it is
			' 3.
			If AP_Ejercicio = Now.Year Then
				If Now.Month = 1 Or Now.Day > 15 Then
					AP_Ejercicio_Periodo = Now.Month
				Else
					AP_Ejercicio_Periodo = Now.Month - 1
				End If
			ElseIf AP_Ejercicio > Now.Year Then
				AP_Ejercicio_Periodo = 12
			Else
				AP_Ejercicio_Periodo = 1
			End If
		End If

		Select Case AP_Ejercicio_PerTipo
			Case 0
				AP_Ejercicio_PerInicio = DateSerial(AP_Ejercicio, 1, 1)
				AP_Ejercicio_PerFin = DateSerial(AP_Ejercicio, 12, 31)
			Case 1
				AP_Ejercicio_PerInicio = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1)
				' DateSerial rolls month 13 into January of the next year, so for period 12 the
				' end date is January 1 minus one day, December 31.
				AP_Ejercicio_PerFin = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo + 1, 1).AddDays(-1)
			Case 2
				' Two-month periods start on odd months: period 4 becomes 3, giving March 1 to
				' April 30.
				If AP_Ejercicio_Periodo Mod 2 <> 1 Then AP_Ejercicio_Periodo -= 1
				AP_Ejercicio_PerInicio = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1)
				AP_Ejercicio_PerFin = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo + 2, 1).AddDays(-1)
			Case 3
				' Period 8 becomes 8 - (7 Mod 3) = 7, giving the quarter July 1 to September 30.
				If AP_Ejercicio_Periodo Mod 3 <> 1 Then AP_Ejercicio_Periodo -= (AP_Ejercicio_Periodo - 1) Mod 3
				AP_Ejercicio_PerInicio = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1)
				AP_Ejercicio_PerFin = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo + 3, 1).AddDays(-1)
			Case 4
				' Period 8 becomes 8 - (7 Mod 4) = 5, giving May 1 to August 31.
				If AP_Ejercicio_Periodo Mod 4 <> 1 Then AP_Ejercicio_Periodo -= (AP_Ejercicio_Periodo - 1) Mod 4
				AP_Ejercicio_PerInicio = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1)
				AP_Ejercicio_PerFin = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo + 4, 1).AddDays(-1)
			Case 6
				' Period 8 becomes 8 - (7 Mod 6) = 7, giving July 1 to December 31.
				If AP_Ejercicio_Periodo Mod 6 <> 1 Then AP_Ejercicio_Periodo -= (AP_Ejercicio_Periodo - 1) Mod 6
				AP_Ejercicio_PerInicio = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo, 1)
				AP_Ejercicio_PerFin = DateSerial(AP_Ejercicio, AP_Ejercicio_Periodo + 6, 1).AddDays(-1)
			Case 12
				' Type 12 always covers the whole year, so the period is forced to 1.
				If AP_Ejercicio_Periodo <> 1 Then AP_Ejercicio_Periodo = 1
				AP_Ejercicio_PerInicio = DateSerial(AP_Ejercicio, 1, 1)
				AP_Ejercicio_PerFin = DateSerial(AP_Ejercicio, 12, 31)
		End Select
	End Sub

	''' <summary>
	''' Loads the full account catalog ordered by NumCta and returns both the adapter and the
	''' DataSet through ByRef, keeping the adapter tied to the filled table; returns False on
	''' success and True after an error message.
	''' </summary>
	Public Function pfrCC_DataSet(ByRef adapterEMA_CC As OleDbDataAdapter,
								  ByRef dsEMA_CC As DataSet) As Boolean
		On Error GoTo Error_Handler

		Dim cstrError As String = "Error al verificar datos del Catalogo de Cuentas"

		Dim sSQL As String

		sSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas ORDER BY Catalogo_Cuentas.NumCta"
		'Creamos el Adapter y llenamos con los datos de la tabla Catalogo_Cuentas
		adapterEMA_CC = New OleDbDataAdapter(sSQL, cnnEMA)
		adapterEMA_CC.MissingSchemaAction = MissingSchemaAction.AddWithKey
		dsEMA_CC = New DataSet()
		adapterEMA_CC.Fill(dsEMA_CC, "Catalogo_Cuentas")

		Return False

Error_Handler:
		If Err.Number <> 0 Then cstrError = cstrError & ControlChars.NewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
		MsgBox(cstrError, MsgBoxStyle.Information, "Datos del Catalogo de Cuentas")
		Return True
	End Function
	Public Function pfrCC_DataSet2(ByRef dsEMA_CC As DataSet,
								   ByVal sFiltro As String) As Boolean
		On Error GoTo Error_Handler

		Dim cstrError As String = "Error al verificar datos del Catalogo de Cuentas"

		' Declare local variables
		Dim sSQL As String

		sSQL = "SELECT Catalogo_Cuentas.* FROM Catalogo_Cuentas"
		' sFiltro is inserted verbatim inside parentheses as the WHERE condition, so it must
		' already be valid SQL for this table; an empty filter loads every account.
		If sFiltro <> "" Then sSQL &= " WHERE (" & sFiltro & ")"
		sSQL &= " ORDER BY Catalogo_Cuentas.NumCta"
		'Creamos el Adapter y llenamos con los datos de la tabla Catalogo_Cuentas
		Dim adptr As New OleDbDataAdapter(sSQL, cnnEMA)
		adptr.MissingSchemaAction = MissingSchemaAction.AddWithKey
		dsEMA_CC = New DataSet()
		adptr.Fill(dsEMA_CC, "Catalogo_Cuentas")

		Return False

Error_Handler:
		If Err.Number <> 0 Then cstrError = cstrError & ControlChars.NewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
		MsgBox(cstrError, MsgBoxStyle.Information, "Datos del Catalogo de Cuentas")
		Return True
	End Function
	Public Function pfrCC_DataSet3(ByRef dsEMA_CC As DataSet,
								   ByVal sFiltro As String) As Boolean
		On Error GoTo Error_Handler

		Dim cstrError As String = "Error al verificar datos del Catalogo de Cuentas"

		' Declare local variables
		Dim sSQL As String

		' Loads only the hierarchy and classification columns, filtered as in pfrCC_DataSet2, and
		' returns the DataSet through ByRef.
		sSQL = "SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.MayorDe, Catalogo_Cuentas.Afectable, Catalogo_Cuentas.SubCtaDe, Catalogo_Cuentas.IdSubCtaDe, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.Naturaleza_Manejo FROM Catalogo_Cuentas"
		If sFiltro <> "" Then sSQL &= " WHERE (" & sFiltro & ")"
		sSQL &= " ORDER BY Catalogo_Cuentas.NumCta"
		'Creamos el Adapter y llenamos con los datos de la tabla Catalogo_Cuentas
		Dim adptr As New OleDbDataAdapter(sSQL, cnnEMA)
		adptr.MissingSchemaAction = MissingSchemaAction.AddWithKey
		dsEMA_CC = New DataSet()
		adptr.Fill(dsEMA_CC, "Catalogo_Cuentas")

		Return False

Error_Handler:
		If Err.Number <> 0 Then cstrError = cstrError & ControlChars.NewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
		MsgBox(cstrError, MsgBoxStyle.Information, "Datos del Catalogo de Cuentas")
		Return True
	End Function
	''' <summary>
	''' Loads Id, number and name, plus RFC, IdCtaAsoc, TipoCuenta and Afectable when boRFC is set,
	''' and optionally adds a placeholder row; returns False on success and True after an error
	''' message.
	''' </summary>
	Public Function pfrCC_DataSet4(ByRef dsEMA_CC As DataSet,
								   ByVal sFiltro As String,
								   ByVal boSinCta As Boolean,
								   ByVal boRFC As Boolean) As Boolean

		On Error GoTo Error_Handler

		Dim cstrError As String = "Error al verificar datos del Catalogo de Cuentas"

		' Declare local variables
		Dim sSQL As String
		Dim adptr As OleDbDataAdapter

		sSQL = "SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta"
		If boRFC Then
			sSQL &= ", Catalogo_Cuentas.RFC, Catalogo_Cuentas.IdCtaAsoc, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.Afectable"
		End If
		sSQL &= " FROM Catalogo_Cuentas"
		If sFiltro <> "" Then sSQL &= " WHERE (" & sFiltro & ")"
		sSQL &= " ORDER BY Catalogo_Cuentas.NumCta"
		If boSinCta Then
			' The placeholder row with IdCta 0 gives the list a "no account" choice; TOP 1 over
			' Catalogo_Cuentas yields exactly one row, so it appears only when the table holds at
			' least one account.
			sSQL &= " UNION SELECT TOP 1 0 AS IdCta, '--Sin Cuenta Seleccionada--' AS NumCta, '--Sin Cuenta Seleccionada--' AS NomCta"
			If boRFC Then
				' The placeholder must list the same columns in the same order as the main SELECT
				' for the UNION to be valid, hence the matching boRFC test.
				sSQL &= ", '' AS RFC, 0 AS IdCtaAsoc, '' AS TipoCuenta, 0 AS Afectable"
			End If
			sSQL &= " FROM Catalogo_Cuentas ORDER BY NumCta"
		End If
		'Creamos el Adapter y llenamos con los datos de la tabla Catalogo_Cuentas
		adptr = New OleDbDataAdapter(sSQL, cnnEMA)
		adptr.MissingSchemaAction = MissingSchemaAction.AddWithKey
		dsEMA_CC = New DataSet()
		adptr.Fill(dsEMA_CC, "Catalogo_Cuentas")

		Return False
		'--------------------------
Error_Handler:
		If Err.Number <> 0 Then cstrError = cstrError & ControlChars.NewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
		MsgBox(cstrError, MsgBoxStyle.Information, "Datos del Catalogo de Cuentas")
		pfrCC_DataSet4 = False
		Return True
		Resume
	End Function
	Public Function pfrCC_DataSet5(ByRef dsEMA_CC As DataSet,
								   ByVal sFiltro As String) As Boolean
		On Error GoTo Error_Handler

		Dim cstrError As String = "Error al verificar datos del Catalogo de Cuentas"

		' Declare local variables
		Dim sSQL As String

		' Adds CtaEspecial, CodAgrup and RFC to the basic columns, filtered and sorted as in
		' pfrCC_DataSet2.
		sSQL = "SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.CtaEspecial, Catalogo_Cuentas.Afectable, Catalogo_Cuentas.CodAgrup, Catalogo_Cuentas.RFC"
		sSQL &= " FROM Catalogo_Cuentas"
		If sFiltro <> "" Then sSQL &= " WHERE (" & sFiltro & ")"
		sSQL &= " ORDER BY Catalogo_Cuentas.NumCta"
		'Creamos el Adapter y llenamos con los datos de la tabla Catalogo_Cuentas
		Dim adptr As New OleDbDataAdapter(sSQL, cnnEMA)
		adptr.MissingSchemaAction = MissingSchemaAction.AddWithKey
		dsEMA_CC = New DataSet()
		adptr.Fill(dsEMA_CC, "Catalogo_Cuentas")

		Return False

Error_Handler:
		If Err.Number <> 0 Then cstrError = cstrError & ControlChars.NewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
		MsgBox(cstrError, MsgBoxStyle.Information, "Datos del Catalogo de Cuentas")
		pfrCC_DataSet5 = False
		Return True
		Resume
	End Function
	Public Function pfrCC_DataSet6(ByRef dsEMA_CC As DataSet,
								   ByVal sFiltro As String) As Boolean
		On Error GoTo Error_Handler

		Dim cstrError As String = "Error al verificar datos del Catalogo de Cuentas"

		' Declare local variables
		Dim sSQL As String

		' Same as pfrCC_DataSet5 plus TipoCuenta and IdCtaAsoc, for callers that also need the
		' account type and associated account.
		sSQL = "SELECT Catalogo_Cuentas.IdCta, Catalogo_Cuentas.NumCta, Catalogo_Cuentas.NomCta, Catalogo_Cuentas.CtaEspecial, Catalogo_Cuentas.Afectable, Catalogo_Cuentas.CodAgrup, Catalogo_Cuentas.RFC, Catalogo_Cuentas.TipoCuenta, Catalogo_Cuentas.IdCtaAsoc"
		sSQL &= " FROM Catalogo_Cuentas"
		If sFiltro <> "" Then sSQL &= " WHERE (" & sFiltro & ")"
		sSQL &= " ORDER BY Catalogo_Cuentas.NumCta"
		'Creamos el Adapter y llenamos con los datos de la tabla Catalogo_Cuentas
		Dim adptr As New OleDbDataAdapter(sSQL, cnnEMA)
		adptr.MissingSchemaAction = MissingSchemaAction.AddWithKey
		dsEMA_CC = New DataSet()
		adptr.Fill(dsEMA_CC, "Catalogo_Cuentas")

		Return False

Error_Handler:
		If Err.Number <> 0 Then cstrError = cstrError & ControlChars.NewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
		MsgBox(cstrError, MsgBoxStyle.Information, "Datos del Catalogo de Cuentas")
		pfrCC_DataSet6 = False
		Return True
		Resume
	End Function

End Module

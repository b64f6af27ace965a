' Reads trial-balance text files into an array of account rows, and writes a sample file in the
' delimited layout. Both importers open the file, show a frmUTC_Proceso progress window, and read
' it line by line. Each accepted account row is packed into one string of fields joined by "||"
' and returned through aCuentasBalanza, and the period date is returned through fPeriodo. All
' three functions return False on success and True after an error or cancel, and the importers
' also return True when no account was loaded. The gsTexto global carries the cancel and close
' signals.
Option Strict Off
Option Explicit On

Partial Module modXML
#Region "Balanza"
	''' <summary>
	''' Imports a file whose fields are split on sSeparador. It takes the period from a labelled
	''' header line and the accounts from rows with at least four fields.
	''' </summary>
	Function pfrIMP_TXT_Balanza(ByVal sArchivo As String, ByRef aCuentasBalanza() As String, ByVal sSeparador As String, ByRef fPeriodo As Date) As Boolean
		On Error GoTo L_Error
		Dim lNumDoc As Long
		Dim bError As Boolean
		Dim sTexto As String
		Dim sReglones() As String
		Dim sCuentas() As String
		Dim lCpts As Integer
		Dim lCont As Long
		Dim lCont2 As Long
		' The result starts as True, so every path except the successful Exit Function reports
		' failure.
		pfrIMP_TXT_Balanza = True

		Dim sMsgError As String
		sMsgError = "Error al abrir el archivo seleccionado."
		frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
		gsTexto = "PROCESO"
		Dim frmProcTC As frmUTC_Proceso
		frmProcTC = New frmUTC_Proceso
		frmProcTC.Show()
		frmProcTC.Text = frmAP_Menu.ts1.Text
		frmProcTC.lbEstado.Text = "Abriendo: " & sArchivo

		pfw_Proceso(frmProcTC, 0, "Abriendo archivo seleccionado")

		frmProcTC.Visible = True

		' If gsTexto reads as cancelled after the first progress update, control jumps to the
		' error block, which then shows the cancellation message.
		If gsTexto = "Progreso-Cancelar" Then
			GoTo L_Error
		End If


		lNumDoc = FreeFile()
		FileOpen(lNumDoc, sArchivo, OpenMode.Input)

		frmProcTC.lbEstado.Text = "Cargando: " & sArchivo
		pfw_Proceso(frmProcTC, 0.035, "Verificando Balanza de comprobación")

		lCont = 0
		lCont2 = 0
		' The buffer starts with 101 slots and grows by ten when full. It is trimmed to the exact
		' count after the loop.
		ReDim aCuentasBalanza(100)
		fPeriodo = Nothing

		pfw_Proceso(frmProcTC, 0.05, "Cargando Movimientos de Balanza de comprobación")
		Do While Not EOF(lNumDoc)
			frmAP_Menu.ts2.Text = "Cargando cuentas."
			sTexto = LineInput(lNumDoc)
			lCont2 += sTexto.Length

			' Progress moves from 0.05 toward 0.43 in proportion to the characters read over the
			' file length. Line terminators are not counted, so the ratio stays below one.
			pfw_Proceso(frmProcTC, 0.05 + 0.38 * (lCont2 / LOF(lNumDoc)), "Cargando Cuentas")

			ReDim sCuentas(6)

			ReDim sReglones(0)
			' A line without the separator keeps a one-element sReglones, so it fails the
			' four-field test below and is skipped.
			If InStr(1, sTexto, sSeparador, CompareMethod.Text) > 0 Then
				sReglones = Split(sTexto, sSeparador, , CompareMethod.Text)

				If bError = False Then
					Dim sCampo As String
					' Only the first field is examined, because the loop exits after one pass.
					' Stopping at Length-2 guarantees that a value field follows it. The label is
					' lowercased, and " de ", " la ", spaces and accents are removed before it is
					' compared against the accepted period labels.
					For lCpts = 0 To sReglones.Length - 2
						sCampo = " " & sReglones(lCpts).ToLower & " "
						sCampo = sCampo.Replace(" de ", " ")
						sCampo = sCampo.Replace(" la ", " ")
						sCampo = sCampo.Replace(" ", "")
						sCampo = CS_QuitarAcentos(sCampo)
						sCampo = sCampo.Trim
						If sCampo = "fechabalanza" Or sCampo = "fecha" Or sCampo = "periodo" Or sCampo = "mes" Or sCampo = "mesbalanza" Or sCampo = "balanza" Or sCampo = "balanzacomprobacion" Then
							fPeriodo = CVFecha(sReglones(lCpts + 1))
							' Dates before 2014 are discarded. For an accepted date, sReglones is
							' cut to one element so the header is not also loaded as an account.
							If fPeriodo >= #01/01/2014# Then
								ReDim sReglones(0)
							Else
								fPeriodo = Nothing
							End If
						End If
						Exit For
					Next
				End If
			End If

			' Rows with four or five fields are padded to six, and Trim turns the missing ones
			' into empty strings. Fields past the sixth are dropped.
			If sReglones.Length >= 4 Then
				ReDim Preserve sReglones(5)
				sCuentas(0) = Trim(sReglones(0))
				sCuentas(1) = Trim(sReglones(1))
				sCuentas(2) = Trim(sReglones(2))
				sCuentas(3) = Trim(sReglones(3))
				sCuentas(4) = Trim(sReglones(4))
				sCuentas(5) = Trim(sReglones(5))

				sCuentas(0) = sCuentas(0).Replace("-", "")
				sCuentas(0) = sCuentas(0).Replace("_", "")
				sCuentas(0) = sCuentas(0).Replace(" ", "")

				If CS_SoloNumeros(sCuentas(0)) <> 0 Then
					' sCuentas has seven slots and the last is never filled, so each row ends with
					' an empty field. For example,
					' "102-000,Bancos,150000.00,60500.00,60500.00,150000.00" becomes
					' "102000||Bancos||150000.00||60500.00||60500.00||150000.00||".
					sTexto = Join(sCuentas, "||")
					If Not lCont < UBound(aCuentasBalanza) Then
						ReDim Preserve aCuentasBalanza(lCont + 10)
					End If
					aCuentasBalanza(lCont) = sTexto
					lCont += 1
				End If
			End If
		Loop

		pfw_Proceso(frmProcTC, 0.4, "Cerrando Balanza de comprobación")

		FileClose(lNumDoc)
		lNumDoc = 0

		' With no accounts loaded, control falls into L_Error with no error number, so the "no
		' accounts" message is shown.
		If lCont = 0 Then
			sMsgError = "No fue posible cargar cuentas del archivo : " & sArchivo
		Else
			ReDim Preserve aCuentasBalanza(lCont - 1)
			gsTexto = "Progreso||Descargar"
			frmProcTC.Close()

			Erase sCuentas
			pfrIMP_TXT_Balanza = False
			Exit Function
		End If
L_Error:
		If Err.Number Then
			sMsgError = sMsgError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
		Else
			If gsTexto = "Progreso-Cancelar" Then
				sMsgError = "Cancelación por el Usuario del proceso de importacion"
			End If
		End If

		MsgBox(sMsgError, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
		bError = False
		GoTo L_Salir
		Resume
L_Salir:
		' Both the error path and the no-data path close any open file and the progress window
		' here, and set gsTexto to the cancel marker.
		If lNumDoc > 0 Then FileClose(lNumDoc)
		gsTexto = "Progreso||Cancelar"
		frmProcTC.Close()
	End Function
	''' <summary>
	''' Writes a sample delimited balance using sSeparador, then opens the new file with
	''' pfw_Archivo_Abrir. Its header and rows follow the layout that pfrIMP_TXT_Balanza reads.
	''' </summary>
	Function pfrIMP_TXT_Balanza_Ej(ByVal sArchivo As String, ByVal sSeparador As String) As Boolean
		On Error GoTo L_Error
		Dim lNumDoc As Long
		Dim bError As Boolean
		Dim sReglon As String

		pfrIMP_TXT_Balanza_Ej = True
		Dim sMsgError As String
		sMsgError = "Error al crear el archivo seleccionado."
		frmAP_Menu.ts2.Text = "Guardando el archivo : " & sArchivo

		If gsTexto = "Progreso-Cancelar" Then
			GoTo L_Error
		End If

		lNumDoc = FreeFile()
		FileOpen(lNumDoc, sArchivo, OpenMode.Output)

		' The first field is a period label and the second is the date, matching the header check
		' in the delimited importer.
		sReglon = "Balanza de comprobación" & sSeparador & "30/OCT/2014"
		PrintLine(lNumDoc, sReglon)

		' Each row carries an account code with a dash, a name and four amounts. The importer
		' strips the dash from the code.
		sReglon = "000-100" & sSeparador & "ACTIVO" & sSeparador & "450000.00" & sSeparador & "135500.00" & sSeparador & "135000.00" & sSeparador & "450500.00"
		PrintLine(lNumDoc, sReglon)

		sReglon = "102-000" & sSeparador & "Bancos" & sSeparador & "150000.00" & sSeparador & "60500.00" & sSeparador & "60500.00" & sSeparador & "150000.00"
		PrintLine(lNumDoc, sReglon)

		sReglon = "103-000" & sSeparador & "Clientes" & sSeparador & "5700.00" & sSeparador & "60500.00" & sSeparador & "60500.00" & sSeparador & "5700.00"
		PrintLine(lNumDoc, sReglon)

		sReglon = "000-200" & sSeparador & "PASIVO" & sSeparador & "-105600.00" & sSeparador & "85200.00" & sSeparador & "75200.00" & sSeparador & "-115600.00"
		PrintLine(lNumDoc, sReglon)

		sReglon = "201-000" & sSeparador & "Proveedores" & sSeparador & "25000.00" & sSeparador & "15000.00" & sSeparador & "1500.00" & sSeparador & "25000.00"
		PrintLine(lNumDoc, sReglon)

		FileClose(lNumDoc)
		lNumDoc = 0

		pfw_Archivo_Abrir(sArchivo)
		pfrIMP_TXT_Balanza_Ej = False
		Exit Function
L_Error:
		If Err.Number Then
			sMsgError = sMsgError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
		Else
			If gsTexto = "Progreso-Cancelar" Then
				sMsgError = "Cancelación por el Usuario del proceso de importacion"
			End If
		End If

		MsgBox(sMsgError, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
		bError = False
		GoTo L_Salir
		Resume
L_Salir:
		If lNumDoc > 0 Then FileClose(lNumDoc)
		gsTexto = "Progreso||Cancelar"
	End Function
	''' <summary>
	''' Imports a fixed-width report. The account fields come from set column positions, and the
	''' period comes from the first line containing "PERIODO :".
	''' </summary>
	Function pfrIMP_Softland_TXT_Balanza(ByVal sArchivo As String, ByRef aCuentasBalanza() As String, ByRef fPeriodo As Date) As Boolean
		On Error GoTo L_Error
		Dim lNumDoc As Long
		Dim bError As Boolean
		Dim sTexto As String
		Dim sCuentas() As String
		Dim lCont As Long
		Dim lCont2 As Long
		Dim sCampo As String

		pfrIMP_Softland_TXT_Balanza = True
		Dim sMsgError As String
		sMsgError = "Error al abrir el archivo seleccionado."
		frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
		gsTexto = "PROCESO"
		Dim frmProcTC As frmUTC_Proceso
		frmProcTC = New frmUTC_Proceso
		frmProcTC.Show()
		frmProcTC.Text = frmAP_Menu.ts1.Text
		frmProcTC.lbEstado.Text = "Abriendo: " & sArchivo

		pfw_Proceso(frmProcTC, 0, "Abriendo archivo seleccionado")

		frmProcTC.Visible = True

		If gsTexto = "Progreso-Cancelar" Then
			GoTo L_Error
		End If


		lNumDoc = FreeFile()
		FileOpen(lNumDoc, sArchivo, OpenMode.Input)

		frmProcTC.lbEstado.Text = "Cargando: " & sArchivo
		pfw_Proceso(frmProcTC, 0.035, "Verificando Balanza de comprobación")

		lCont = 0
		lCont2 = 0
		ReDim aCuentasBalanza(100)
		fPeriodo = Nothing

		pfw_Proceso(frmProcTC, 0.05, "Cargando Movimientos de Balanza de comprobación")
		Do While Not EOF(lNumDoc)
			frmAP_Menu.ts2.Text = "Cargando cuentas."
			sTexto = LineInput(lNumDoc)
			lCont2 += sTexto.Length

			pfw_Proceso(frmProcTC, 0.05 + 0.38 * (lCont2 / LOF(lNumDoc)), "Cargando Cuentas")

			' Columns 1 to 15 hold the account code. A row is treated as an account only when this
			' code is numeric once dashes, underscores and spaces are removed.
			sCampo = Mid(sTexto, 1, 15)
			sCampo = CS_Trim(sCampo)
			' The fPeriodo = Nothing test keeps only the first period line. A later line
			' containing "PERIODO :" falls through to the account check instead.
			If sTexto <> "" AndAlso fPeriodo = Nothing AndAlso InStr(sTexto, "PERIODO :", CompareMethod.Text) > 0 Then
				sCampo = Mid(sTexto, InStr(sTexto, "PERIODO :", CompareMethod.Text) + Len("PERIODO :"))
				sCampo = sCampo.Trim
				sCampo = Mid(sCampo, 1, 8)
				' The eight characters after the label are read as day, month and year in
				' two-digit parts. For example, "31/10/14" gives DateSerial(14, 10, 31).
				fPeriodo = DateSerial(CInt(Mid(sCampo, 7, 2)), CInt(Mid(sCampo, 4, 2)), CInt(Mid(sCampo, 1, 2)))
			ElseIf sCampo <> "" AndAlso IsNumeric(sCampo.Replace("-", "").Replace("_", "").Replace(" ", "")) Then
				ReDim sCuentas(6)
				sCuentas(0) = sCampo
				sCuentas(0) = sCuentas(0).Replace("-", "")
				sCuentas(0) = sCuentas(0).Replace("_", "")
				sCuentas(0) = sCuentas(0).Replace(" ", "")

				' The name is read from column 16 for 33 characters. The four amounts start at
				' columns 51, 67, 83 and 99, and each is 15 wide.
				sCampo = Mid(sTexto, 16, 33)
				sCampo = CS_Trim(sCampo)
				sCuentas(1) = sCampo
				sCampo = Mid(sTexto, 51, 15)
				sCampo = CS_Trim(sCampo)
				sCuentas(2) = sCampo
				sCampo = Mid(sTexto, 67, 15)
				sCampo = CS_Trim(sCampo)
				sCuentas(3) = sCampo
				sCampo = Mid(sTexto, 83, 15)
				sCampo = CS_Trim(sCampo)
				sCuentas(4) = sCampo
				sCampo = Mid(sTexto, 99, 15)
				sCampo = CS_Trim(sCampo)
				sCuentas(5) = sCampo

				If sCuentas(0) <> "" AndAlso IsNumeric(sCuentas(0)) Then
					sTexto = Join(sCuentas, "||")
					If Not lCont < UBound(aCuentasBalanza) Then
						ReDim Preserve aCuentasBalanza(lCont + 10)
					End If
					aCuentasBalanza(lCont) = sTexto
					lCont += 1
				End If
			End If
		Loop

		pfw_Proceso(frmProcTC, 0.4, "Cerrando Balanza de comprobación")

		FileClose(lNumDoc)
		lNumDoc = 0

		If lCont = 0 Then
			sMsgError = "No fue posible cargar cuentas del archivo : " & sArchivo
		Else
			' The array is trimmed to the loaded rows before the success return, so its upper
			' bound equals the row count minus one.
			ReDim Preserve aCuentasBalanza(lCont - 1)
			gsTexto = "Progreso||Descargar"
			frmProcTC.Close()

			Erase sCuentas
			pfrIMP_Softland_TXT_Balanza = False
			Exit Function
		End If
L_Error:
		If Err.Number Then
			sMsgError = sMsgError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
		Else
			If gsTexto = "Progreso-Cancelar" Then
				sMsgError = "Cancelación por el Usuario del proceso de importacion"
			End If
		End If

		MsgBox(sMsgError, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
		bError = False
		GoTo L_Salir
		Resume
L_Salir:
		If lNumDoc > 0 Then FileClose(lNumDoc)
		gsTexto = "Progreso||Cancelar"
		frmProcTC.Close()
	End Function


#End Region
End Module

' Imports an account trial balance from an Excel workbook into a string array, one "||"-joined
' record per account. Excel is driven by late binding: the file is opened read-only, and an
' optional title row supplies the period date. The code then either finds the six columns by their
' header text or assumes they are columns A to F, and reads rows until ten blank account cells in
' a row. A progress form runs alongside; each row checks gsTexto for a cancel request. All exits
' share one error block, which reports sError, closes Excel if still open and closes the form.
Option Strict Off
Option Explicit On

Partial Module modXML
	''' <summary>
	''' Returns False on success and True on any failure or cancellation. aCuentasBalanza is
	''' replaced, and fPeriodo is changed only when the title row carries a date.
	''' </summary>
	Public Function pfrIMP_Excel_Balanza(ByVal sArchivo As String, ByRef aCuentasBalanza() As String, ByVal boBuscarCol As Boolean, ByRef fPeriodo As Date) As Boolean
		' Runtime errors land on the same block as the explicit GoTo L_Error jumps, so sError is
		' reset before each stage to name the step that failed.
		On Error GoTo L_ERR
		Dim sError As String
		Dim sNomArchivo As String
		Dim oExcel As Object
		Dim lColumnas(6) As Long
		' Set once Excel is started and cleared after the normal close, so L_Exit quits Excel only
		' if it is still running.
		Dim boExcel As Boolean  ' Indica si la aplicación de Excel quedó abierta

		pfrIMP_Excel_Balanza = True
		oExcel = New Object
		sError = "Error al abrir el archivo seleccionado."

		frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo
		gsTexto = "PROCESO"

		Dim X As Integer

		Dim frmProceso As New frmUTC_Proceso
		'             Presenta formulario
		frmProceso.Show()
		frmProceso.Text = frmAP_Menu.ts1.Text
		frmProceso.lbEstado.Text = "Abriendo: " & sArchivo
		Call pfw_Proceso(frmProceso, 0, "Abriendo Archivo seleccionado")
		frmProceso.Visible = True
		Dim aCampo() As String  ' Array que contiene los datos del registro actual
		If gsTexto = "Progreso-Cancelar" Then
			GoTo L_Error
		End If

		sError = "No se puede abrir la Aplicación Microsoft Excel, es necesario contar con la versión 97 - 2013 para poder realizar la exportación. Favor de Verificar...."

		oExcel = CreateObject("Excel.Application")
		boExcel = True
		sError = "Error al abrir el archivo de Excel"
		oExcel.Workbooks.Open(FileName:=sArchivo, ReadOnly:=True, IgnoreReadOnlyRecommended:=True)

		sNomArchivo = pfwPath_Archivo(sArchivo, True)

		' Cells below always refer to the active workbook, so a name mismatch is treated as a
		' failed load rather than reading some other workbook.
		If sNomArchivo <> oExcel.ActiveWorkbook.Name Then
			sError = "No fue posible cargar el archivo : " & sArchivo
			GoTo L_Error
		End If

		sError = "Error al verificar el archivo de Excel"

		'        Verificar contenido del Profile
		frmProceso.lbEstado.Text = "Cargando: " & sArchivo
		Call pfw_Proceso(frmProceso, 0.035, "Verificando Catálogo")
		Dim nReg_Act As Long    ' # de registro en el que se encuentra el lApunte
		Dim nCta_Act As Long    ' # de registro en el que se encuentra lCuenta
		Dim lFila As Long
		Dim sCampo As String

		nReg_Act = 0
		nCta_Act = 0
		ReDim aCuentasBalanza(100)
		lFila = 1

		' An optional title row holding the report date is consumed before headers or data are
		' looked for.
		If oExcel.Cells(lFila, 1).Value = "Balanza de comprobación al" Then
			If IsDate(oExcel.Cells(lFila, 2).Value) Then
				fPeriodo = oExcel.Cells(lFila, 2).Value
			End If
			lFila = lFila + 1
		End If
		Dim nEnc As Integer
		nEnc = 0

		If boBuscarCol Then
			X = 0
			Dim lFilaUltima As Long
			Dim lCol As Integer
			lFilaUltima = lFila
			' ReDim without Preserve zeroes every column slot before the search.
			ReDim lColumnas(5)
			' Scans at most eleven rows, since X stops the loop once past 10. lFilaUltima records
			' the lowest row where any header matched, so data starts below the deepest header.
			While (lColumnas(0) = 0 Or lColumnas(1) = 0 Or lColumnas(2) = 0 Or lColumnas(3) = 0 Or lColumnas(4) = 0)
				For lCol = 1 To 100
					sCampo = oExcel.Cells(lFila, lCol).Value
					If sCampo <> "" Then
						sCampo = CS_QuitarAcentos(sCampo)
						If sCampo <> "" Then
							sCampo = sCampo.ToLower
						End If
						' Normalises the header. For example, "Nombre de la Cuenta" becomes
						' "nombre de la cuenta" and then "nombrecuenta". " de la " must go before
						' " de " and " la ", or it would leave "nombrela cuenta".
						sCampo = Replace(sCampo, ".", "", 1, -1, CompareMethod.Text)
						sCampo = Replace(sCampo, ",", "", 1, -1, CompareMethod.Text)
						sCampo = Replace(sCampo, "/", "", 1, -1, CompareMethod.Text)
						sCampo = Replace(sCampo, " de la ", "", 1, -1, CompareMethod.Text)
						sCampo = Replace(sCampo, " de ", "", 1, -1, CompareMethod.Text)
						sCampo = Replace(sCampo, " la ", "", 1, -1, CompareMethod.Text)
						sCampo = Replace(sCampo, "saldo ", "", 1, -1, CompareMethod.Text)
						sCampo = Replace(sCampo, "saldos ", "", 1, -1, CompareMethod.Text)
						sCampo = Replace(sCampo, " ", "", 1, -1, CompareMethod.Text)

						Select Case sCampo
							Case "numerocuenta", "numcuenta", "cuenta", "clavecuenta", "clave", "numcta", "cta"
								' For each field, the first matching header found is kept and
								' later duplicates are ignored.
								If lColumnas(0) = 0 Then
									lColumnas(0) = lCol
									If lFila > lFilaUltima Then lFilaUltima = lFila
								End If
							Case "nombrecuenta", "nomcuenta", "nomcta", "descripcioncuenta", "descta", "desccuenta", "desc", "nombre", "descripcion"
								If lColumnas(1) = 0 Then
									lColumnas(1) = lCol
									If lFila > lFilaUltima Then lFilaUltima = lFila
								End If
							Case "inicial", "iniciales"
								If lColumnas(2) = 0 Then
									lColumnas(2) = lCol
									If lFila > lFilaUltima Then lFilaUltima = lFila
								End If
							Case "debe", "cargo", "cargos"
								If lColumnas(3) = 0 Then
									lColumnas(3) = lCol
									If lFila > lFilaUltima Then lFilaUltima = lFila
								End If
							Case "haber", "abonos", "abono"
								If lColumnas(4) = 0 Then
									lColumnas(4) = lCol
									If lFila > lFilaUltima Then lFilaUltima = lFila
								End If
							Case "fin", "final", "actual", "actuales", "finales"
								If lColumnas(5) = 0 Then
									lColumnas(5) = lCol
									If lFila > lFilaUltima Then lFilaUltima = lFila
								End If
						End Select
					End If
					If lColumnas(0) > 0 And lColumnas(1) > 0 And lColumnas(2) > 0 And lColumnas(3) > 0 And lColumnas(4) > 0 And lColumnas(5) > 0 Then
						Exit For
					End If
				Next
				X = X + 1
				lFila = lFila + 1
				If X > 10 Then
					Exit While
				End If
			End While
			X = 0
			' Builds one message naming every header still missing, using comma separators once X
			' shows something is already listed.
			If lColumnas(0) = 0 Or lColumnas(1) = 0 Or lColumnas(2) = 0 Or lColumnas(3) = 0 Or lColumnas(4) = 0 Or lColumnas(5) = 0 Then
				sError = "No fue posible encontrar los encabezados del"
				If lColumnas(0) = 0 And lColumnas(1) = 0 Then
					sError = sError & " número y nombre de las cuentas"
					X = 2
				Else
					If lColumnas(0) = 0 Then
						sError = sError & " número de las cuentas"
						X = 1
					End If
					If lColumnas(1) = 0 Then
						sError = sError & " nombre de las cuentas"
						X = 1
					End If
				End If
				If lColumnas(2) = 0 Then
					If X > 0 Then
						sError = sError & ","
					End If
					sError = sError & " Saldo Inicial"
					X = X + 1
				End If
				If lColumnas(3) = 0 Then
					If X > 0 Then
						sError = sError & ","
					End If
					sError = sError & " Debe"
					X = X + 1
				End If
				If lColumnas(4) = 0 Then
					If X > 0 Then
						sError = sError & ","
					End If
					sError = sError & " Haber"
					X = X + 1
				End If
				If lColumnas(5) = 0 Then
					If X > 0 Then
						sError = sError & ","
					End If
					sError = sError & " Saldo Final"
					X = X + 1
				End If
				sError = sError & ", en caso de tener dudas de como deben llamarse los encabezados utilice el ejemplo de como Importar desde Excel."
				GoTo L_Error
			Else
				nEnc = 0
				lFila = lFilaUltima + 1
			End If
		Else
			' Without a header search, the layout is fixed: A number, B name, C opening, D debit,
			' E credit, F closing.
			For X = 0 To 5
				lColumnas(X) = X + 1
			Next
		End If

		' Preserve keeps the six found columns and adds zeroed slots 6 and 7 for the fallback
		' columns.
		ReDim Preserve lColumnas(7)

		' lColumnas(6) is a fallback for the opening balance: the adjacent column, left first, if no
		' other header uses it. Example: name in B and opening in D gives C. 0 means there is no
		' fallback.
		If (lColumnas(2) - 1) <> lColumnas(1) Then
			lColumnas(6) = lColumnas(2) - 1
			For X = 0 To 5
				If lColumnas(X) = lColumnas(6) Then
					lColumnas(6) = 0
					Exit For
				End If
			Next
		ElseIf (lColumnas(2) + 1) <> lColumnas(3) Then
			lColumnas(6) = lColumnas(2) + 1
			For X = 0 To 5
				If lColumnas(X) = lColumnas(6) Then
					lColumnas(6) = 0
					Exit For
				End If
			Next
		Else
			lColumnas(6) = 0
		End If
		' lColumnas(7) does the same for the closing balance. Its check also includes lColumnas(6), so the
		' two fallbacks never share a column.
		If (lColumnas(5) - 1) <> lColumnas(4) Then
			lColumnas(7) = lColumnas(5) - 1
			For X = 0 To 6
				If lColumnas(X) = lColumnas(7) Then
					lColumnas(7) = 0
					Exit For
				End If
			Next
		Else
			lColumnas(7) = lColumnas(5) + 1
			For X = 0 To 6
				If lColumnas(X) = lColumnas(7) Then
					lColumnas(7) = 0
					Exit For
				End If
			Next
		End If


		' nEnc counts consecutive rows with an empty account number. Ten in a row ends the import,
		' and any non-empty account resets it.
		While (nEnc < 10)
			'              Agregar cuenta al Array
			If nReg_Act > 100 Then
				nReg_Act = 100
			End If
			' nReg_Act is capped at 100, so progress runs from 0.05 to 0.43. For example, 50
			' accounts loaded gives 0.05 + 0.38 × 0.5 = 0.24.
			Call pfw_Proceso(frmProceso, 0.05 + 0.38 * (nReg_Act / 100), "Cargando Cuentas")

			If gsTexto = "Progreso-Cancelar" Then
				GoTo L_Error
			End If

			' Seven slots are allocated but only six are filled, so each joined record ends with
			' an empty seventh field after a trailing "||".
			ReDim aCampo(6)
			aCampo(0) = oExcel.Cells(lFila, lColumnas(0)).Value
			aCampo(1) = oExcel.Cells(lFila, lColumnas(1)).Value
			aCampo(2) = oExcel.Cells(lFila, lColumnas(2)).Value
			' Empty cells come back as Nothing. They are turned into "" so Trim can be called, and
			' blank balances finally default to "0".
			If aCampo(2) Is Nothing Then
				aCampo(2) = ""
			End If
			If aCampo(2).Trim = "" And lColumnas(6) > 0 Then
				aCampo(2) = oExcel.Cells(lFila, lColumnas(6)).Value
				If aCampo(2) Is Nothing Then
					aCampo(2) = ""
				End If
			End If
			If aCampo(2).Trim = "" Then
				aCampo(2) = "0"
			End If
			aCampo(3) = oExcel.Cells(lFila, lColumnas(3)).Value
			aCampo(4) = oExcel.Cells(lFila, lColumnas(4)).Value
			aCampo(5) = oExcel.Cells(lFila, lColumnas(5)).Value
			If aCampo(5) Is Nothing Then
				aCampo(5) = ""
			End If
			If aCampo(5).Trim = "" And lColumnas(7) > 0 Then
				aCampo(5) = oExcel.Cells(lFila, lColumnas(7)).Value
				If aCampo(5) Is Nothing Then
					aCampo(5) = ""
				End If
			End If
			If aCampo(5).Trim = "" Then
				aCampo(5) = "0"
			End If

			'              Quitar espacios y guiones
			If aCampo(0) <> "" Then
				aCampo(0) = aCampo(0).Replace("-", "")
				aCampo(0) = aCampo(0).Replace("_", "")
				aCampo(0) = aCampo(0).Replace(" ", "")
			End If
			If aCampo(0) = "" Then
				nEnc = nEnc + 1
			Else
				' Para evitar el # de posición sea una cadena
				If CS_Numero(aCampo(0)) <> 0 Then
					sCampo = Join(aCampo, "||")

					' The array starts with 101 slots and grows ten past the current count
					' whenever the next index would reach its upper bound.
					If nCta_Act >= UBound(aCuentasBalanza) Then
						ReDim Preserve aCuentasBalanza(nCta_Act + 10)
					End If
					aCuentasBalanza(nCta_Act) = sCampo

					nCta_Act = nCta_Act + 1
					nEnc = 0

					If nCta_Act >= 100 Then
						nReg_Act = 100
					Else
						nReg_Act = nCta_Act
					End If
				Else
					nEnc = 0
				End If
			End If

			lFila = lFila + 1
			'              Siguiente Fila
			nReg_Act = nReg_Act + 1

			' Forces the loop to end at row 65536 even if blank account cells never reach ten in a
			' row.
			If lFila >= 65536 Then
				nEnc = 10
			End If
		End While
		Call pfw_Proceso(frmProceso, 0.4, "Cerrando Catálogo")
		oExcel.DisplayAlerts = False
		oExcel.Workbooks.Close()
		oExcel.Quit()
		oExcel.DisplayAlerts = True
		boExcel = False
		' A file that yields no accepted account is a failure even though Excel opened and closed
		' normally.
		If nCta_Act = 0 Then
			sError = "No fue posible cargar cuentas del archivo : " & sArchivo
			GoTo L_Error
		Else
			' Trims the spare slots, so UBound equals the number of accounts minus one.
			ReDim Preserve aCuentasBalanza(nCta_Act - 1)
			gsTexto = "Progreso||Descargar"
			'              Descarga el formulario del proceso
			frmProceso.Close()
			aCampo = Nothing
			pfrIMP_Excel_Balanza = False
			Exit Function
		End If
L_ERR:
L_Error:
		' A runtime error appends its number and text to the stage message. Otherwise a cancel
		' replaces the message, and explicit jumps keep the text already set.
		If Err.Number Then
			sError = sError & vbCrLf & "Error # " & Err.Number & "; " & Err.Description
		ElseIf gsTexto = "Progreso-Cancelar" Then
			sError = "Cancelación por el Usuario del proceso de importacion"
		End If
		MsgBox(sError, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)
		pfrIMP_Excel_Balanza = True
		GoTo L_Exit
		Resume L_Exit
L_Exit:
		If boExcel Then
			oExcel.DisplayAlerts = False
			oExcel.Quit()
			oExcel.DisplayAlerts = True
		End If
		gsTexto = "Progreso||Cancelar"
		frmProceso.Close()
	End Function

End Module

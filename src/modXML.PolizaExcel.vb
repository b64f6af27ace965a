' Imports accounting journal entries (pólizas) from an Excel workbook, driven through late-bound
' COM automation, into an array of delimited movement strings. Column A of the active sheet is
' read row by row. A póliza header row sets the type, number, date and concept, taken from the row
' below it. An account header row maps the five movement columns, and each later non-blank row
' becomes one movement. The scan ends after ten blank rows in a row, at row 65536, on cancel or on
' error, and gsTexto carries the cancel request in and the outcome out.
Imports System.Data.OleDb
Imports System.Xml.Serialization
Imports System.Web.Services.Protocols

Partial Module modXML

    ''' <summary>
    ''' Returns True by default and on every error, cancel or empty-sheet path. It returns False
    ''' only after at least one movement is stored, and then aMovimientos holds exactly that many
    ''' entries.
    ''' </summary>
    Public Function pfrIMP_Excel_Poliza(sArchivo As String, ByRef aMovimientos() As String, sFormato As String) As Boolean
        Dim xlAplicacion As New Object, sMsgError, sPath As String
        Dim aCampos() As String, lMovs As Long, lTotReng As Long
        Dim iReng As Long, iColumna As Long, iCeldaC As Integer, sTipoMov As String = ""
        Dim dFecPol As Date, lNumPol As Long, sConceptoPol As String = ""
        ' Holds the column numbers found on the last header row. Its upper bound, 3 after a póliza
        ' header and 4 after a movement header, tells the Case Else branch which header came last.
        Dim lColumnas(3) As Long
        Dim bAbierto As Boolean = False
        Dim bCargado As Boolean

        ' Any failing Excel call or cell conversion jumps to the handler, which shows whatever
        ' sMsgError held at that moment.
        On Error GoTo OpenErr_Handler
        pfrIMP_Excel_Poliza = True
        ' sMsgError is updated before each step so the message names the stage where an error
        ' occurred.
        sMsgError = "Error al abrir el archivo seleccionado."
        frmAP_Menu.ts2.Text = "Abriendo archivo : " & sArchivo

        gsTexto = "PROCESO"
        Dim frmUTCProgreso As New frmUTC_Proceso
        frmUTCProgreso.Show()
        frmUTCProgreso.Text = frmAP_Menu.ts1.Text
        frmUTCProgreso.lbEstado.Text = "Abriendo: " & sArchivo

        pfw_Proceso(frmUTCProgreso, 0, "Abriendo Archivo seleccionado")
        frmUTCProgreso.Visible = True

        ' A cancel requested before Excel starts skips everything below and goes straight to the
        ' handler's message and cleanup.
        If gsTexto = "Progreso-Cancelar" Then
        Else
            sMsgError = "No se puede abrir la Aplicación Microsoft Excel, es necesario contar con la versión 97 - 2013 para poder realizar la exportación. Favor de Verificar...."
            xlAplicacion = CreateObject("Excel.Application")

            ' Set only after CreateObject succeeds, so the cleanup at Salir quits Excel only when
            ' an instance exists.
            bAbierto = True
            sMsgError = "Error al abrir el archivo de Excel"
            xlAplicacion.Workbooks.Open(FileName:=sArchivo, ReadOnly:=True, IgnoreReadOnlyRecommended:=True)
            sPath = pfwPath_Archivo(sArchivo, True)
            ' A mismatch leaves the load error in sMsgError and falls through to the handler with no
            ' runtime error.
            If sPath <> xlAplicacion.ActiveWorkbook.Name Then
                sMsgError = "No fue posible cargar el archivo : " & sArchivo
            Else
                sMsgError = "Error al verificar el archivo de Excel"
                frmUTCProgreso.lbEstado.Text = "Cargando: " & sArchivo

                pfw_Proceso(frmUTCProgreso, 0.035, "Verificando Pólizas")
                lMovs = 0
                lTotReng = 0
                iReng = 1

                ReDim aMovimientos(100)
                iCeldaC = 0
                ' iCeldaC counts consecutive rows whose column A is blank; any non-blank row
                ' resets it, so ten blank rows in a row end the scan.
                While iCeldaC < 10
                    ' lTotReng is capped at 100, so progress runs from 0.05 to 0.43; after 50 data
                    ' rows it reports 0.05 + 0.5 * 0.38 = 0.24.
                    pfw_Proceso(frmUTCProgreso, 0.05 + (lTotReng / 100) * 0.38, "Cargando Cuentas")
                    If gsTexto = "Progreso-Cancelar" Then GoTo OpenErr_Handler

                    iColumna = 1
                    sPath = subCargarCelda(xlAplicacion.Cells(iReng, iColumna).Value)
                    ' Column A and the header names across the row are matched without regard to
                    ' case.
                    Select Case UCase(sPath)
                        Case "POLIZA"
                            ' Encabezado de la Poliza
                            ReDim lColumnas(3)

                            ' Searches the first 100 columns of the header row and stops early
                            ' once all four headers have been found.
                            For iColumna = 1 To 100
                                sPath = subCargarCelda(xlAplicacion.Cells(iReng, iColumna).Value)
                                Select Case UCase(sPath)
                                    Case "POLIZA"
                                        ' Tipo de Poliza
                                        lColumnas(0) = iColumna
                                        ' This match is case-sensitive. An unlisted spelling keeps
                                        ' the previous sTipoMov, or "" if no type has been set
                                        ' yet.
                                        sPath = subCargarCelda(xlAplicacion.Cells(iReng + 1, iColumna).Value)
                                        Select Case sPath
                                            Case "Ingreso", "Ingresos", "In"
                                                sTipoMov = "IN"
                                            Case "Egresos", "Egreso", "Eg"
                                                sTipoMov = "EG"
                                            Case "Diario", "Di", "Dr"
                                                sTipoMov = "DI"
                                        End Select

                                    Case "NUMERO", "NUM", "NUMERO DE LA POLIZA", "NUMERO POLIZA", "NUM DE LA POLIZA", "NUM DE POLIZA", "NUM POLIZA"
                                        'Numero de Poliza
                                        lColumnas(1) = iColumna
                                        lNumPol = xlAplicacion.Cells(iReng + 1, iColumna).Value

                                    Case "FECHA", "FECHA DE LA POLIZA", "FECHA DE POLIZA", "FECHA POLIZA"
                                        ' Fecha de la Poliza
                                        lColumnas(2) = iColumna
                                        dFecPol = xlAplicacion.Cells(iReng + 1, iColumna).Value

                                    Case "CONCEPTO", "CONCEPTO DE LA POLIZA", "CONCEPTO DE POLIZA", "CONCEPTO POLIZA"
                                        ' Concepto de la Poliza
                                        lColumnas(3) = iColumna
                                        sConceptoPol = xlAplicacion.Cells(iReng + 1, iColumna).Value
                                End Select
                                If lColumnas(0) > 0 And lColumnas(1) > 0 And lColumnas(2) > 0 And lColumnas(3) > 0 Then Exit For
                            Next
                            iReng = iReng + 1
                            iCeldaC = 0

                        Case "NUMERO DE CUENTA", "NUM DE CUENTA", "NUMERO CUENTA", "NUM CUENTA", "NUMERO DE CTA", "NUM DE CTA", "CUENTA", "CTA"
                            ' Encabezado de los Movimientos
                            ReDim lColumnas(4)

                            For iColumna = 1 To 100
                                sPath = subCargarCelda(xlAplicacion.Cells(iReng, iColumna).Value)
                                Select Case UCase(sPath)
                                    Case "NUMERO DE CUENTA", "NUM DE CUENTA", "NUMERO CUENTA", "NUM CUENTA", "NUMERO DE CTA", "NUM DE CTA", "CUENTA", "CTA"
                                        ' Numero de Cuenta
                                        lColumnas(0) = iColumna

                                    Case "TIPO DE MOVIMIENTO", "TIPO MOV", "TIPO"
                                        ' Tipo de Movimiento
                                        lColumnas(1) = iColumna

                                    Case "IMPORTE", "IMPORTE DEL MOVIMIENTO", "IMP DEL MOVIMIENTO", "IMP MOVIMIENTO", "IMP DEL MOV", "IMP MOV"
                                        ' Importe del Movimiento
                                        lColumnas(2) = iColumna

                                    Case "REFERENCIA", "REFERENCIA DEL MOVIMIENTO", "REF DEL MOVIMIENTO", "REF MOVIMIENTO", "REF DEL MOV", "REF MOV"
                                        ' Referencia del Movimiento
                                        lColumnas(3) = iColumna

                                    Case "CONCEPTO", "CONCEPTO DEL MOVIMIENTO"
                                        ' Concepto del Movmiento
                                        lColumnas(4) = iColumna
                                End Select
                                If lColumnas(0) > 0 And lColumnas(1) > 0 And lColumnas(2) > 0 And lColumnas(3) > 0 And lColumnas(4) > 0 Then Exit For
                            Next
                            iCeldaC = 0

                        Case ""
                            iCeldaC = iCeldaC + 1

                        Case Else
                            ' Verificamos si ya se leyo el encabezado de los Movimientos
                            If UBound(lColumnas) = 4 Then
                                ReDim aCampos(10)

                                aCampos(0) = sTipoMov
                                aCampos(1) = CStr(lNumPol)
                                ' The date is stored as its OLE Automation serial number, a day
                                ' count written as text.
                                aCampos(2) = CStr(dFecPol.ToOADate())
                                aCampos(3) = sConceptoPol

                                aCampos(4) = xlAplicacion.Cells(iReng, lColumnas(0)).Value
                                aCampos(5) = Nothing
                                ' Cargo o Abono
                                Select Case CStr(xlAplicacion.Cells(iReng, lColumnas(1)).Value)
                                    Case "Cargo", "C", "Debe", "D", "1"
                                        aCampos(6) = "1"
                                    Case "Abono", "A", "Haber", "H", "2"
                                        aCampos(6) = "2"
                                    Case Else
                                        aCampos(6) = "1"
                                End Select
                                aCampos(7) = xlAplicacion.Cells(iReng, lColumnas(2)).Value
                                aCampos(8) = xlAplicacion.Cells(iReng, lColumnas(3)).Value
                                aCampos(9) = xlAplicacion.Cells(iReng, lColumnas(4)).Value

                                ' The zero-based position of this movement in aMovimientos.
                                aCampos(10) = CStr(lMovs)

                                ' With lMovs = 100 and upper bound 100, the array grows to 121
                                ' slots (upper bound 120).
                                If lMovs >= UBound(aMovimientos) Then ReDim Preserve aMovimientos(lMovs + 20)
                                sPath = Join(aCampos, "||")
                                aMovimientos(lMovs) = sPath
                                lMovs = lMovs + 1

                                lTotReng = lTotReng + 1
                                If lTotReng > 100 Then lTotReng = 100
                            End If
                            iCeldaC = 0
                    End Select
                    iReng = iReng + 1
                    If iReng >= 65536& Then iCeldaC = 10
                End While

                pfw_Proceso(frmUTCProgreso, 0.4, "Cerrando Catálogo")

                ' Cerrar el archivo de Excel
                xlAplicacion.DisplayAlerts = False
                ' Alerts are turned off so closing the workbook and quitting Excel raise no
                ' prompts.
                xlAplicacion.Workbooks.Close()
                xlAplicacion.Quit()
                xlAplicacion.DisplayAlerts = True

                ' Cleared so the cleanup at Salir does not call Quit on Excel a second time.
                bAbierto = False
                ' With no movements, execution falls into the handler with no error, so the user
                ' sees this load message.
                If lMovs = 0 Then
                    sMsgError = "No fue posible cargar cuentas del archivo : " & sArchivo
                Else
                    ' Trims the spare slots so the upper bound is lMovs - 1; for example, 7
                    ' movements leave indices 0 to 6.
                    ReDim Preserve aMovimientos(-1 + lMovs)

                    ' Tells the progress machinery that the import succeeded before the early
                    ' return.
                    gsTexto = "Progreso||Descargar"
                    frmUTCProgreso.Close()

                    aCampos = Nothing
                    lColumnas = Nothing
                    pfrIMP_Excel_Poliza = False
                    Return pfrIMP_Excel_Poliza
                End If
            End If
        End If
OpenErr_Handler:
        ' An error appends its number and description to the stage message. Otherwise the cancel
        ' flag replaces the message, and any other case keeps it as set.
        If Err.Number Then
            sMsgError = sMsgError & vbNewLine & "Error # " & CStr(Err.Number) & "; " & Err.Description
        Else
            If gsTexto = "Progreso-Cancelar" Then sMsgError = "Cancelación por el Usuario del proceso de importacion"
        End If

        MsgBox(sMsgError, MsgBoxStyle.Critical, frmAP_Menu.ts1.Text)

        bCargado = False
        ' Resume clears the error state and continues at Salir; with no error, execution reaches
        ' the same label by falling through.
        If Err.Number Then Resume Salir
Salir:
        If bAbierto = True Then
            xlAplicacion.DisplayAlerts = False
            xlAplicacion.Quit()
            xlAplicacion.DisplayAlerts = True
        End If
        ' Reached on every failure, cancel or empty path, so the progress form's caller sees a
        ' cancel result.
        gsTexto = "Progreso||Cancelar"
        frmUTCProgreso.Close()
    End Function

End Module

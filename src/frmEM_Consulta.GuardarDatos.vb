' Saves the company settings shown on this form into the same "Empresa" row (key 1) of two data
' sets, one through adapterEMA_EM and one through adapterSEM_EM, keeping both rows in step. It
' copies text boxes, check boxes and combo choices into columns named by each control's Tag, and
' builds the account format from the block count and block lengths. It checks the account catalog
' settings before marking them configured, refreshes the AP_ globals from the saved values, and
' stores extra options through pfrEM_Config_Guardar. Both adapters are then updated, the sueldos
' data sets are refreshed and the form is reloaded. subGuardarDatos returns False on success and
' True when the save fails or is cancelled, after showing a message.
Partial Public Class frmEM_Consulta
    Inherits System.Windows.Forms.Form



    Private Function subGuardarDatos() As Boolean
        ' Any runtime error jumps to ErrorGD, which adds the error number and description to
        ' sError before showing it.
        On Error GoTo ErrorGD
        Dim sError As String = "Error al cargar los datos de la empresa"

        Dim lCantCuentas As Long
        Dim ctlCtl As Control
        Dim LongBloq As Long

        Dim dtrEMA_EM As DataRow
        Dim dtrSEM_EM As DataRow

        Dim strTipoPolPred As String
        Dim intCC_Porc As Short
        Dim txtControl As TextBox
        Dim strAux As String
        Dim Carac() As String
        Dim intContLong As Long
        Dim chkControl As CheckBox
        Dim Valido As Boolean
        Dim FrmRef As Form
        Dim strCmdName As String

        ' Both data sets must be filled before the rows can be found; every later edit works on
        ' these two rows.
        adapterEMA_EM.Fill(dsEMA_EM, "Empresa")
        adapterSEM_EM.Fill(dsSEM_EM, "Empresa")

        ' Find needs a primary key on the table; if no row has key 1, the first column access
        ' raises an error that goes to ErrorGD.
        dtrEMA_EM = dsEMA_EM.Tables("Empresa").Rows.Find(1)
        dtrSEM_EM = dsSEM_EM.Tables("Empresa").Rows.Find(1)

        '*** Verifica que se haya introducido el nombre de la empresa
        txEM_Nom.Text = txEM_Nom.Text.Trim
        If txEM_Nom.Text = "" Then
            sError = "No se puede guaradar los datos de la empresa debido a que no se ha capturado el nombre de la misma, favor de verificar..."
            GoTo ManejadorErrores
        End If

        dtrEMA_EM.BeginEdit()
        dtrSEM_EM.BeginEdit()

        ' Only asks to correct the stored year; answering No keeps the old value and the save goes
        ' on.
        If dtrEMA_EM("EjercicioAct") <> AP_Ejercicio Then
            If MsgBox("El ejercicio actual no concuerda con los datos guardados, ¿ Desea corregir este error ?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Me.Text) = vbYes Then
                dtrEMA_EM("EjercicioAct") = AP_Ejercicio
                dtrSEM_EM("EjercicioAct") = AP_Ejercicio
            End If
        End If

        ' Each text box in panel1 names its column in Tag; txEM_Ubic is skipped, so its text is
        ' not written here.
        For Each ctlCtl In panel1.Controls
            If ctlCtl.GetType Is GetType(TextBox) Then
                txtControl = ctlCtl

                If txtControl.Name <> txEM_Ubic.Name Then
                    dtrEMA_EM.Item(txtControl.Tag) = txtControl.Text
                    dtrSEM_EM.Item(txtControl.Tag) = txtControl.Text
                End If
            End If
        Next
        '*** Pregunta por el manejo de los Bloques
        If cbCC_Formato.SelectedIndex = (cbCC_Formato.Items.Count - 1) Then
            ' With the last format choice the pattern is built from the blocks: txCC_Bloq "3" and
            ' txCC_CarBloq "2, 3, 4" give "XX-XXX-XXXX". If the list has fewer entries than the
            ' block count, the index error goes to ErrorGD.
            If txCC_Bloq.Text <> "" And txCC_CarBloq.Text <> "" Then
                If IsNumeric(txCC_Bloq.Text) Then
                    LongBloq = CLng(txCC_Bloq.Text)
                    Carac = Split(txCC_CarBloq.Text, ", ", -1, CompareMethod.Text)
                    strAux = ""
                    For intContLong = 0 To LongBloq - 1
                        If intContLong = 0 Then
                            strAux = ""
                        Else
                            strAux = strAux & "-"
                        End If
                        strAux = strAux & StrDup(CInt(Carac(intContLong)), "X")
                    Next intContLong
                    Me.txCC_Formato.Text = strAux
                End If
            End If
        Else
            ' Any other choice saves the combo text itself as the format.
            Me.txCC_Formato.Text = cbCC_Formato.Text
        End If

        '*** Si el número de cuentas es 0, obtiene la cantidad de cuentas que tiene la empresa
        If IsDBNull(dtrEMA_EM("CantCuentas")) OrElse dtrEMA_EM("CantCuentas") = 0 Then
            ' The count is written only when it is not zero, so a zero result leaves the column
            ' null or zero and keeps the catalog editable.
            lCantCuentas = pfrCC_Cuentas()
            If lCantCuentas <> 0 Then
                dtrEMA_EM("CantCuentas") = lCantCuentas
            End If
        End If

        '*** Actualiza el estado de Manejo del Catálogo de Cuentas
        If IsDBNull(dtrEMA_EM.Item(chkCC_Config.Tag)) OrElse Not dtrEMA_EM.Item(chkCC_Config.Tag) OrElse IsDBNull(dtrEMA_EM("CantCuentas")) OrElse dtrEMA_EM("CantCuentas") = 0 Then
            ' Valido starts True and is set to False by any required catalog value that is
            ' missing, so the configured flag is set only when all of them are filled.
            Valido = True

            '*** Verifica si ha capturado algún valor en el catálogo de cuentas de la empresa
            For Each ctlCtl In panCC.Controls
                If ctlCtl.GetType Is GetType(TextBox) Then
                    txtControl = ctlCtl
                    strAux = CStr(txtControl.Tag)

                    '*** Nota: Verifica si es un Bloque, de una cantidad (Tag, EM_CC_Tot2x1201)
                    If InStr(strAux, "CC_ManejoBloq", CompareMethod.Text) > 0 Then
                        '*** Verifica la cantidad de Bloques
                        If Mid(strAux, 1, strAux.ToString.Length - 1) = "CC_ManejoBloq" Then
                            strAux = Mid(strAux, 1, strAux.ToString.Length - 1)
                        End If
                        If Mid(strAux, 1, strAux.ToString.Length - 2) = "CC_ManejoBloq" Then
                            strAux = Mid(strAux, 1, strAux.ToString.Length - 2)
                        End If

                        '*** Actualiza el manejo de Bloques
                        Select Case cbCC_ManejoBloq.SelectedIndex
                            Case 0
                                dtrEMA_EM.Item(strAux) = "BN"
                            Case 1
                                dtrEMA_EM.Item(strAux) = "BM"
                            Case 2
                                dtrEMA_EM.Item(strAux) = "MM"
                            ' With no block handling chosen, "XX" is stored and the catalog cannot
                            ' be marked configured.
                            Case Else
                                '*** No hay manejo de bloques
                                dtrEMA_EM.Item(strAux) = "XX"
                                Valido = False
                        End Select
                    Else
                        If strAux = "CC_CarBloq" Then
                            ' Block lengths are stored with "|" in place of ", ", so "2, 3, 4"
                            ' becomes "2|3|4".
                            dtrEMA_EM.Item(strAux) = Replace(txtControl.Text, ", ", "|", 1, -1, CompareMethod.Text)
                        Else
                            ' Blank block or total counts are stored as 0 so these numeric columns
                            ' never get an empty string.
                            If (strAux = "CC_CarTot" Or strAux = "CC_Bloq") And txtControl.Text = "" Then
                                dtrEMA_EM.Item(strAux) = 0
                            Else
                                If strAux <> "CantCuentas" And strAux <> "" Then
                                    dtrEMA_EM.Item(strAux) = txtControl.Text
                                End If
                            End If
                        End If
                    End If

                    ' Each catalog column is copied to the second row, and empty text or a zero
                    ' count makes the settings invalid, except the block fields when the format is
                    ' "Formato Libre".
                    If strAux <> "CantCuentas" And strAux <> "" Then
                        dtrSEM_EM.Item(strAux) = dtrEMA_EM.Item(strAux)
                        If strAux <> "CC_Bloq" And strAux <> "CC_CarTot" Then
                            If IsDBNull(dtrEMA_EM.Item(strAux)) Then
                                dtrEMA_EM.Item(strAux) = ""
                            End If

                            If dtrEMA_EM.Item(strAux) = "" And Valido Then
                                If strAux <> "CC_CarBloq" OrElse txCC_Formato.Text <> "Formato Libre" Then
                                    Valido = False
                                End If
                            End If
                        Else
                            If dtrEMA_EM.Item(strAux) = 0 And Valido Then
                                If strAux <> "CC_Bloq" OrElse txCC_Formato.Text <> "Formato Libre" Then
                                    Valido = False
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' The first checked item wins: item 0 gives "AL", item 1 "NU", and neither gives "XX",
            ' which makes the settings invalid.
            If chlCC_TipoCar.GetItemChecked(0) Then
                dtrEMA_EM.Item(chlCC_TipoCar.Tag) = "AL"
            Else
                If chlCC_TipoCar.GetItemChecked(1) Then
                    dtrEMA_EM.Item(chlCC_TipoCar.Tag) = "NU"
                Else
                    dtrEMA_EM.Item(chlCC_TipoCar.Tag) = "XX"
                    Valido = False
                End If
            End If
            dtrSEM_EM.Item(chlCC_TipoCar.Tag) = dtrEMA_EM.Item(chlCC_TipoCar.Tag)

            '*** ¿ Se pueden hacer los cambios ?
            If Valido Then
                '   Si se puede modificar el Catálogo ...
                '---Revisa si hay alguna forma del catálogo de cuentas
                If System.Windows.Forms.Application.OpenForms.Count > 2 Then
                    For Each FrmRef In System.Windows.Forms.Application.OpenForms
                        If FrmRef Is My.Forms.m_frmCC_Consulta Then
                            MsgBox("No es posible modificar la configuración del Catálogo de Cuentas mientras se encuentre abierta la pantalla de la ""Consulta del Catálogo de Cuentas"", favor de cerrar la pantalla e intentar nuevamente", MsgBoxStyle.Critical, Me.Text)
                            dtrEMA_EM.CancelEdit()
                            dtrSEM_EM.CancelEdit()
                            Return True
                        End If
                    Next
                End If
                ' The configured flag is set in both rows and in AP_CC_Config, which blocks this
                ' branch on later saves once an account count exists.
                dtrEMA_EM.Item(chkCC_Config.Tag) = True
                dtrSEM_EM.Item(chkCC_Config.Tag) = True

                AP_CC_Config = True

            End If

            ' Any type other than "AL", including "XX", counts as numeric.
            AP_CCF_Numerico = (dtrEMA_EM.Item(chlCC_TipoCar.Tag) <> "AL")
            AP_CCF_Txt = dtrEMA_EM.Item("CC_Formato")
            AP_CCF_ManejoBloques = dtrEMA_EM.Item("CC_ManejoBloq")

            Call pfrEMA_CC_Formato()
        Else
            ' Only block handling is saved here; an index outside 0 to 2 leaves the stored value
            ' unchanged.
            strCmdName = "CC_ManejoBloq"
            '*** Actualiza el manejo de Bloques
            Select Case cbCC_ManejoBloq.SelectedIndex
                Case 0
                    dtrEMA_EM.Item(strCmdName) = "BN"
                Case 1
                    dtrEMA_EM.Item(strCmdName) = "BM"
                Case 2
                    dtrEMA_EM.Item(strCmdName) = "MM"
            End Select
            dtrSEM_EM.Item(strCmdName) = dtrEMA_EM.Item(strCmdName)

            AP_CCF_ManejoBloques = dtrEMA_EM.Item("CC_ManejoBloq")
        End If

        '--- PURIFICACION
        For Each ctlCtl In tp3.Controls
            If ctlCtl.GetType Is GetType(CheckBox) Then
                chkControl = ctlCtl
                dtrEMA_EM.Item(chkControl.Tag) = chkControl.Checked
                dtrSEM_EM.Item(chkControl.Tag) = chkControl.Checked
            End If
        Next

        '*** Actualiza información del catalogo de cuentas
        dtrEMA_EM.Item("IdCta_CP_IVA_AC") = IdCP_Num_IVA_AC
        dtrSEM_EM.Item("IdCta_CP_IVA_AC") = IdCP_Num_IVA_AC

        dtrEMA_EM.Item("IdCta_CP_IVA_AP") = IdCP_Num_IVA_AP
        dtrSEM_EM.Item("IdCta_CP_IVA_AP") = IdCP_Num_IVA_AP

        dtrEMA_EM.Item("IdCta_CP_IVA_TP") = IdCP_Num_IVA_TP
        dtrSEM_EM.Item("IdCta_CP_IVA_TP") = IdCP_Num_IVA_TP

        dtrEMA_EM.Item("IdCta_CP_IVA_TR") = IdCP_Num_IVA_TR
        dtrSEM_EM.Item("IdCta_CP_IVA_TR") = IdCP_Num_IVA_TR

        dtrEMA_EM.Item("IdCta_CP_Ventas") = IdCtaIng
        dtrSEM_EM.Item("IdCta_CP_Ventas") = IdCtaIng

        dtrEMA_EM.Item("IdCta_CP_Costos") = IdCtaPV_Cost
        dtrSEM_EM.Item("IdCta_CP_Costos") = IdCtaPV_Cost

        dtrEMA_EM.Item("IdCta_Banco") = IdBanco
        dtrSEM_EM.Item("IdCta_Banco") = IdBanco

        '*** Pólizas
        strTipoPolPred = "---"
        ' Index 0 or no choice leaves "---" as the default voucher type.
        Select Case cbCP_TipoPolPred.SelectedIndex
            Case 1
                strTipoPolPred = "DIA"
            Case 2
                strTipoPolPred = "EGR"
            Case 3
                strTipoPolPred = "ING"
        End Select
        Call pfrEM_Config_Guardar("EM_CP_Pol", strTipoPolPred)
        Call pfrEM_Config_Guardar("EM_Imp_DIA", sCP_ImpCFDI_ManejoDIA)
        ' "NDia" mode always gives "Cost" here and "BxM" on the next line, whatever the check
        ' boxes say.
        Call pfrEM_Config_Guardar("EM_PV_Cost", If(chkCP_ImpCFDI_ManejoPV.Checked Or sCP_ImpCFDI_ManejoDIA = "NDia", "Cost", "Pas"))
        Call pfrEM_Config_Guardar("EM_Pol_BxM", If(chkCP_ImpCFDI_Banco_x_Mov.Checked And sCP_ImpCFDI_ManejoDIA <> "NDia", "1mov", "BxM"))
        Call pfrEM_Config_Guardar("EM_Imp_PGe", If(chkCP_ImpCFDI_PublicoGeneralPorNombre.Checked, "Nom", "-"))
        Call pfrEM_Config_Guardar("EM_Imp_MFP", If(chkCP_ImpCFDI_MovFormaPago.Checked, "Si", "-"))

        '--- PURIFICACION
        If dtrEMA_EM.Item(chkCC_Config.Tag) <> dtrSEM_EM.Item(chkCC_Config.Tag) Or dtrSEM_EM.Item(chlCC_TipoCar.Tag) <> dtrEMA_EM.Item(chlCC_TipoCar.Tag) Then
            dtrSEM_EM.Item("Actualizado") = #12:00:00 PM#
        Else
            dtrSEM_EM.Item("Actualizado") = Now
        End If
        dtrEMA_EM.Item("Actualizado") = Now

        ' Edits must be ended before Update, or the rows would not be saved as changed.
        dtrEMA_EM.EndEdit()
        dtrSEM_EM.EndEdit()

        '*** Obtiene el manejo del nivel de deteccion para el calculo del ISR
        intCC_Porc = 3

        If cbCC_NivelDetermanaISR.SelectedIndex >= 0 Then
            intCC_Porc = cbCC_NivelDetermanaISR.SelectedValue
        End If
        If intCC_Porc < 2 Then
            intCC_Porc = 2
        ElseIf intCC_Porc > 4 Then
            intCC_Porc = 4
        End If
        ' The option is saved only when the level changes.
        If AP_CC_NivelDetermanaISR <> intCC_Porc Then
            AP_CC_NivelDetermanaISR = intCC_Porc
            Call pfrEM_Config_Guardar("CC_Niv_ISR", AP_CC_NivelDetermanaISR.ToString("0"))
        End If

        Call pfrEM_Config_Guardar("CC_CodAgr", If(chkCC_ManejoCodAgrup.Checked, "CodAg", "NCA"))
        Call pfrEM_Config_Guardar("CC_Coprop", If(chkCC_Coprop.Checked, "Copr", "-"))

        '*** Actualiza datos en la base de datos
        Dim cbEMA As New OleDb.OleDbCommandBuilder(adapterEMA_EM)
        adapterEMA_EM.Update(dsEMA_EM, "Empresa")

        Dim cbSEMA As New OleDb.OleDbCommandBuilder(adapterSEM_EM)
        adapterSEM_EM.Update(dsSEM_EM, "Empresa")

        ' The form is marked as unmodified once both updates succeed.
        boModificar = False

        ' Actualiza la informacion de manejo de sueldos de la empresa
        If pfrEM_DataSet(adapterEMA_EM, dsEMA_EM) Then Return True
        If pfrSEM_DataSet(adapterSEM_EM, dsSEM_EM) Then Return True

        ' Reloads the form so it shows the data as stored.
        subCargarDatos()

        Return False

ErrorGD:
        ' Validation failures jump past this to ManejadorErrores, so only runtime errors add a
        ' number and description.
        If Err.Number <> 0 Then
            sError = sError & vbCrLf & "Error # " & CStr(Err.Number) & "; " & Err.Description
        End If

ManejadorErrores:
        MsgBox(sError, MsgBoxStyle.Critical, Me.Text)
        subGuardarDatos = False
        ' True tells the caller the save failed, whether from validation or from a runtime error.
        Return True
        Resume
    End Function


End Class

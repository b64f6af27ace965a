Option Strict Off
Option Explicit On

Partial Class frmIMP_PolizasDatos

    ''' <summary>
    ''' Saves the checked movements as pólizas: rows with the same type, number and period form one
    ''' póliza (class "NOR", dated as imported) saved through pfrPol_Guardar. A póliza whose debits
    ''' and credits differ is refused with a message and the rest go on.
    ''' </summary>
    Private Sub cmdImportar_Click(sender As Object, e As EventArgs) Handles cmdImportar.Click
        ' EndEdit commits a checkbox edit still open in grdIMP, so the importar flags read in the
        ' next lines include the user's last click.
        grdIMP.EndEdit()
        Dim iPolizas As Integer = 0
        Dim sRechazadas As String = ""
        ' The key joins type, number and period with "|", so rows form one póliza only when all
        ' three match; for example type "Dr", number 15 and period 3 give the key "Dr|15|3".
        Dim aGrupos = aIMP_Movs.Where(Function(m) m.importar).GroupBy(Function(m) m.TipoPoliza & "|" & m.NumPoliza & "|" & m.Periodo)
        ' The form stays disabled while the groups are saved and is enabled again after the loop.
        Me.Enabled = False
        For Each oGrupo In aGrupos
            Dim oPrimero As modDef.IMP_Poliza = oGrupo.First
            Dim sNombre As String = oPrimero.TipoPoliza & " " & oPrimero.NumPoliza & " (" & oPrimero.fPoliza.ToString("dd-MMM-yyyy") & ")"
            ' The half-cent tolerance absorbs Double rounding: totals of 1000.00 and 1000.004
            ' pass, while 1000.00 and 1000.01 are refused.
            If Math.Abs(oGrupo.Sum(Function(m) CDbl(m.Debe)) - oGrupo.Sum(Function(m) CDbl(m.Haber))) > 0.005 Then
                sRechazadas &= vbNewLine & sNombre & ": cargos y abonos no coinciden"
                Continue For
            End If
            Dim oPol As New modDef.Poliza(-1, oPrimero.NumPoliza, oPrimero.TipoPoliza, "NOR", oPrimero.fPoliza, oPrimero.Concepto, oPrimero.Periodo,
                                          AP_Ejercicio, oPrimero.fPoliza.Month, Today, "-", IdUsuarioAct, 0, #1/1/1990#, "MXP", 1, False, 0, -1)
            Dim aMovs() As modDef.Mov_Poliza = oGrupo.Select(Function(m) New modDef.Mov_Poliza(-1, -1, m.IdCta, If(m.Referencia <> "", m.Referencia, m.Concepto),
                                                                                              CDbl(m.Debe), CDbl(m.Haber), "MXP", 1, False, 0, 0, 0)).ToArray
            ' pfrPol_Guardar returns True when the save fails, so a True result is listed as
            ' rejected and only False counts as imported.
            If pfrPol_Guardar(oPol, aMovs) Then
                sRechazadas &= vbNewLine & sNombre & ": no fue posible guardarla"
            Else
                iPolizas += 1
            End If
        Next
        Me.Enabled = True
        ' Other forms are notified through pfaActualiza only when at least one póliza was saved.
        If iPolizas > 0 Then pfaActualiza("Poliza", Me.Name)
        MsgBox(If(iPolizas > 0, "Se importaron " & iPolizas & " pólizas", "No se importó ninguna póliza") &
               If(sRechazadas <> "", vbNewLine & "Pólizas no importadas:" & sRechazadas, ""),
               If(sRechazadas = "", MsgBoxStyle.Information, MsgBoxStyle.Exclamation), Me.Text)
        ' The form closes only after some póliza was saved, so a run where everything was refused
        ' leaves the data open for correction.
        If iPolizas > 0 Then Me.Close()
    End Sub

End Class

' Lets the user view the XML of the CFDI selected in grdCFDIs, and makes the filter combos easier
' to use from the keyboard. Both buttons check for a current cell, get a path from subExtraeXML,
' and stop with a message if the path is empty or the file is missing. One button opens a reader
' dialog and the other hands the file to a shared opener. Each combo highlights its matching label
' on focus, and Enter moves to the next control.
Option Strict Off
Option Explicit On

Partial Public Class frmCFDI_CargarDatos_Poliza
    Inherits System.Windows.Forms.Form

    '-- Procedimiento para ver la VENTANA del LECTOR de los XML
    Private Sub btnVerCFDI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVerCFDI.Click
        If grdCFDIs.CurrentCell Is Nothing Then Exit Sub

        Dim sRutaArch As String = subExtraeXML()
        ' An empty path means no file was produced, so the existence check is skipped.
        If sRutaArch = "" Then
            MsgBox("No ha sido posible extraer el archivo XML desde la base de datos", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        If System.IO.File.Exists(sRutaArch) = False Then
            MsgBox("No ha sido posible localizar el archivo XML desde la base de datos", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        ' The path reaches the reader through the shared gsTexto string, set before the dialog is
        ' created, as "LeerXML||" followed by the path.
        gsTexto = "LeerXML||" & sRutaArch
        Dim frmX = New frmCFDI_Lector
        frmX.ShowDialog(Me)
    End Sub

    Private Sub btnXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXML.Click
        If grdCFDIs.CurrentCell Is Nothing Then Exit Sub

        Dim sRutaArch As String = subExtraeXML()
        If sRutaArch = "" Then
            MsgBox("No ha sido posible extraer el archivo XML desde la base de datos", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If
        If System.IO.File.Exists(sRutaArch) = False Then
            MsgBox("No ha sido posible localizar el archivo XML desde la base de datos", MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        End If

        ' Same checks as btnVerCFDI, but the path goes to the modACE_Comun routine instead of the
        ' reader dialog.
        Call modACE_Comun.pfw_Archivo_PDF_Abrir(sRutaArch)
    End Sub


    Private Sub cb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPeriodo.GotFocus, cbTipoDocs.GotFocus, cbBancoAsoc.GotFocus, cbMostrarRFC.GotFocus
        Dim cb As ComboBox = sender

        '-- Color del label
        Dim sLbName As String = "lb" & Mid(cb.Name, 3)
        ' A trailing 1 or 2 is dropped so numbered combos share one label, e.g. "cbPeriodo1" gives
        ' "lbPeriodo1", then "lbPeriodo".
        If Mid(sLbName, sLbName.Length) = "1" Or Mid(sLbName, sLbName.Length) = "2" Then
            sLbName = Mid(sLbName, 1, sLbName.Length - 1)
        End If
        ' The label is searched only among the combo's siblings in the same parent container.
        Dim lbTitulo As Label = cb.Parent.Controls.Item(sLbName)
        Call pfcTx_Foco(lbTitulo, "Az2")
    End Sub

    ''' <summary>
    ''' No importara en que combo este, presionar la tecla ENTER para que funcione como tab
    ''' </summary>
    Private Sub cb_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbPeriodo.KeyDown, cbTipoDocs.KeyDown, cbBancoAsoc.KeyDown, cbMostrarRFC.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Keys.Return equals Keys.Enter, so this is true only when Shift is the sole modifier;
            ' Shift+Enter then moves backward.
            Dim ShiftTabKeyPressed = ((e.KeyCode And Keys.KeyCode) = Keys.Return) AndAlso (e.Modifiers = Keys.Shift)
            Me.SelectNextControl(CType(Me.ActiveControl, ComboBox), Not ShiftTabKeyPressed, True, True, True)
            e.Handled = True
            ' Suppressing the key press keeps Enter from reaching the combo after focus has moved.
            e.SuppressKeyPress = True
        End If
    End Sub

End Class

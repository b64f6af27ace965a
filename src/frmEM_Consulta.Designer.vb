Partial Class frmEM_Consulta
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private adapterEMA_EM As New System.Data.OleDb.OleDbDataAdapter()
    Private dsEMA_EM As New System.Data.DataSet()

    Private adapterSEM_EM As New System.Data.OleDb.OleDbDataAdapter()
    Private dsSEM_EM As New System.Data.DataSet()

End Class

Imports System.Data.OleDb
Partial Public Class frmCC_Consulta
    Inherits System.Windows.Forms.Form

#Region "Class Level Objects"
    'General
    Private adapterEMA_CC As New OleDbDataAdapter
    Private dsEMA_CC As New DataSet
    Private IdCtaAct As Integer = 0 ' Jet's Long Integer (Int32), as the IdCta the combos hold
    Private boAltaCuenta As Boolean = False
    Private boNiveles As Boolean = False
    Private boCL As Boolean = False
    Private boPV As Boolean = False
    Private boBAN As Boolean = False
    Private boPV_Cost As Boolean = False

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, managed components are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form still releases its window handle even if disposing
            ' the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

End Class

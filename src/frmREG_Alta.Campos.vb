' Holds the form's private working state and wires up its lifetime: the constructor builds the
' designer controls, and Dispose releases the component container before handing off to the base
' form.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Web.Services
Imports Newtonsoft
Imports ACEcalCore.Services
Imports System.Xml.Serialization
Imports ZenroRel.ACE_Dto
Imports System.Runtime.Serialization.Json
Imports Newtonsoft.Json
Imports ACEcalCore.Constantes
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports ZenroRel.Soporte
Imports ZenroRel.ACE_Costos.Costos
Imports System.Net.Mail

Partial Public Class frmREG_Alta
    Inherits System.Windows.Forms.Form

    Private sSolicitud As String = ""
    Private sArchivoDeposito As String = ""
    Private sArchivoRed As String = ""
    Private sHDD_Red As String = ""
    Private lCant As Long = 0
    ''' <summary>
    ''' Evaluated once per instance, before the constructor body runs InitializeComponent.
    ''' </summary>
    Private boVista As Boolean = modACE_Comun.pfw_Vista()
    Private boWin81 As Boolean = False
    Private boVerProcedimiento As Boolean = False
    Private enEsperaAutoriza As Boolean = True
    Private validando As Boolean = False
    Private fVerificacion As Date = #1/1/1900#
    Private iVerificacion As Integer = 0

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit Dispose, not when the finalizer
            ' calls with disposing False.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is disposed even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms

End Class

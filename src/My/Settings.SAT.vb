Namespace My
    Partial Friend NotInheritable Class MySettings
        ''' <summary>
        ''' Folder of CFDI XML files that stands for what the SAT holds on record (used by the SAT
        ''' stand-ins in stubs/: CFDI status and bulk download). A relative path is taken from the
        ''' data folder (DB_Ubicacion), so the default is &lt;data folder&gt;/SAT_Registros.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("SAT_Registros")>
        Public ReadOnly Property SAT_Carpeta() As String
            Get
                Return CType(Me("SAT_Carpeta"), String)
            End Get
        End Property
    End Class
End Namespace

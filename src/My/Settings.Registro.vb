Namespace My
    Partial Friend NotInheritable Class MySettings
        ''' <summary>
        ''' Host (and port) of the licence server, ending in "/"; modACE_WS puts "https://" or
        ''' "http://" before it and "AuthDevices/..." after it.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("servicio-licencias.example/")>
        Public ReadOnly Property Licencias_Servidor() As String
            Get
                ' The settings indexer returns the value from the application's config file, or
                ' the DefaultSettingValue when the file gives none. Application scope makes it
                ' read-only at run time, so a different server is set in the config file, not in
                ' code.
                Return CType(Me("Licencias_Servidor"), String)
            End Get
        End Property

        ''' <summary>SMTP server of the mail to support (pfw_CorreoACE).</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("smtp.gmail.com")>
        Public ReadOnly Property Correo_Servidor() As String
            Get
                Return CType(Me("Correo_Servidor"), String)
            End Get
        End Property

        ''' <summary>
        ''' Port for the support-mail SMTP connection to Correo_Servidor. The "587" default text is
        ''' converted to Integer because the property is declared Integer.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("587")>
        Public ReadOnly Property Correo_Puerto() As Integer
            Get
                Return CType(Me("Correo_Puerto"), Integer)
            End Get
        End Property

        ''' <summary>
        ''' Whether the SMTP connection to Correo_Servidor uses SSL; the default text "True" becomes
        ''' the Boolean True.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public ReadOnly Property Correo_SSL() As Boolean
            Get
                ' The settings base already stores the value as Boolean, so CType only unboxes it.
                Return CType(Me("Correo_SSL"), Boolean)
            End Get
        End Property

        ''' <summary>SMTP user and password (sent only when the server asks for them).</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("avisos@remitente.example")>
        Public ReadOnly Property Correo_Usuario() As String
            Get
                Return CType(Me("Correo_Usuario"), String)
            End Get
        End Property

        ''' <summary>
        ''' SMTP password paired with Correo_Usuario. Like the other application-scoped settings, it
        ''' can only be changed in the config file.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("<SMTP_PASSWORD>")>
        Public ReadOnly Property Correo_Contrasenya() As String
            Get
                Return CType(Me("Correo_Contrasenya"), String)
            End Get
        End Property
    End Class
End Namespace

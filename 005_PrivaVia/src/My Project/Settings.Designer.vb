Namespace My

    ''' <summary>
    ''' The application's settings. Each default is the service's own address; App.config
    ''' (PrivaVia.exe.config) may point it elsewhere.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("https://test.paxfacturacion.com.mx:453/webservices/wcfRecepcionasmx.asmx")> _
        Public ReadOnly Property PrivaVia_PaxPruebas_wcfRecepcionASMX() As String
            Get
                Return CType(Me("PrivaVia_PaxPruebas_wcfRecepcionASMX"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.paxfacturacion.com.mx:453/webservices/wcfRecepcionasmx.asmx")> _
        Public ReadOnly Property PrivaVia_mx_Pax_wcfRecepcionASMX() As String
            Get
                Return CType(Me("PrivaVia_mx_Pax_wcfRecepcionASMX"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.invoiceone.mx/TimbreCFDI/TimbreCFDI.asmx")> _
        Public ReadOnly Property PrivaVia_mx_invoiceone_TimbreCFDI() As String
            Get
                Return CType(Me("PrivaVia_mx_invoiceone_TimbreCFDI"), String)
            End Get
        End Property
    End Class
End Namespace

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

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("https://wsprod2.facturehoy.com/CFDI32/WsEmisionTimbrado")> _
        Public ReadOnly Property PrivaVia_FactureHoy12_WsEmisionTimbradoService() As String
            Get
                Return CType(Me("PrivaVia_FactureHoy12_WsEmisionTimbradoService"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://pruebasclientes.facturehoy.com:8080/CFDI32/WsEmisionTimbrado")> _
        Public ReadOnly Property PrivaVia_com_facturehoy_pruebasclientes_WsEmisionTimbradoService() As String
            Get
                Return CType(Me("PrivaVia_com_facturehoy_pruebasclientes_WsEmisionTimbradoService"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://pruebasclientes.facturehoy.com:8080/CFDI33/WsEmisionTimbrado33")> _
        Public ReadOnly Property PrivaVia_FactureHoy3_3Prueba_WsEmisionTimbrado33() As String
            Get
                Return CType(Me("PrivaVia_FactureHoy3_3Prueba_WsEmisionTimbrado33"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("https://wsprod3.facturehoy.com/CFDI33/WsEmisionTimbrado33")> _
        Public ReadOnly Property PrivaVia_com_facturehoy_wsprod31_WsEmisionTimbrado33() As String
            Get
                Return CType(Me("PrivaVia_com_facturehoy_wsprod31_WsEmisionTimbrado33"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("https://wsprod3.facturehoy.com/CFDI40/WsEmisionTimbrado40")> _
        Public ReadOnly Property PrivaVia_FactureHoy40_WsEmisionTimbrado40() As String
            Get
                Return CType(Me("PrivaVia_FactureHoy40_WsEmisionTimbrado40"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://pruebasclientes.facturehoy.com:8080/CFDI40/WsEmisionTimbrado40")> _
        Public ReadOnly Property PrivaVia_FactureHoy40_Pruebas_WsEmisionTimbrado40() As String
            Get
                Return CType(Me("PrivaVia_FactureHoy40_Pruebas_WsEmisionTimbrado40"), String)
            End Get
        End Property

        ''' <summary>BanBajío's stamping address (BanBajio.vb). The code has none of its own.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public ReadOnly Property BanBajio() As String
            Get
                Return CType(Me("BanBajio"), String)
            End Get
        End Property

        ''' <summary>Scheme, host and port for Comercio Digital's addresses (DireccionServicio.vb); empty keeps the code's own.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public ReadOnly Property ComercioDigital() As String
            Get
                Return CType(Me("ComercioDigital"), String)
            End Get
        End Property

        ''' <summary>Scheme, host and port for Diverza's addresses (DireccionServicio.vb); empty keeps the code's own.</summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public ReadOnly Property Diverza() As String
            Get
                Return CType(Me("Diverza"), String)
            End Get
        End Property
    End Class
End Namespace

Namespace mx.Pax

    ''' <summary>
    ''' SOAP client of PAX's production reception service (fnEnviarXML), like PaxPruebas's. The
    ''' endpoint comes from the application settings.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="wcfRecepcionASMXSoap", [Namespace]:="https://www.paxfacturacion.com.mx:453")> _
    Public Class wcfRecepcionASMX
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' MyBase.New takes no address; Url is assigned right after, so nothing is sent before the
        ''' settings value is in place.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Read from the application settings each time a client is built; callers can still
            ' reassign Url on one instance without touching the setting.
            Me.Url = My.MySettings.Default.PrivaVia_mx_Pax_wcfRecepcionASMX
        End Sub

        ''' <summary>
        ''' Document/literal, wrapped: the six arguments become child elements of one fnEnviarXML
        ''' element in the given namespace, and the first argument is the SOAPAction the request
        ''' carries.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.paxfacturacion.com.mx:453/fnEnviarXML", RequestNamespace:="https://www.paxfacturacion.com.mx:453", ResponseNamespace:="https://www.paxfacturacion.com.mx:453", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function fnEnviarXML(ByVal psComprobante As String, ByVal psTipoDocumento As String, ByVal pnId_Estructura As Integer, ByVal sNombre As String, ByVal sContraseña As String, ByVal sVersion As String) As String
            ' Invoke is synchronous and blocks until the reply comes; a SOAP fault comes back as a
            ' raised exception. The array's order must match this method's parameters, because
            ' Invoke maps values to parameters by position.
            Dim results() As Object = Me.Invoke("fnEnviarXML", New Object() {psComprobante, psTipoDocumento, pnId_Estructura, sNombre, sContraseña, sVersion})
            ' The wrapped reply gives one value, the service's string answer, at index 0; it is
            ' returned as sent, without parsing.
            Return CType(results(0), String)
        End Function
    End Class

    ''' <summary>Argument of the fnEnviarXMLCompletedEventHandler delegate of this namespace.</summary>
    Public Class fnEnviarXMLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Friend Sub New(ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
        End Sub
    End Class
End Namespace

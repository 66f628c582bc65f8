Namespace SolucionFactibleProd

    ''' <summary>
    ''' WCF client of Solución Factible's production stamping service (Axis2, SOAP 1.1): timbrar, the
    ''' operation SolucionFactible.Timbrar calls. The endpoint is a client entry of App.config.
    ''' </summary>
    Partial Public Class TimbradoPortTypeClient
        Inherits System.ServiceModel.ClientBase(Of TimbradoPortType)

        ''' <summary>endpointConfigurationName names a client endpoint of App.config.</summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            ' ClientBase looks up the binding and address under this name in the
            ' system.serviceModel client section of the configuration file. A name with no
            ' matching entry makes construction throw, so the test and production clients differ
            ' only by the entry they name.
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>Stamps cfdi (the sealed CFDI's bytes; zip when they are a ZIP of several).</summary>
        Public Function timbrar(ByVal usuario As String, ByVal password As String, ByVal cfdi() As Byte, ByVal zip As Boolean) As CFDICertificacion
            ' Packs the four arguments into the message contract. The members' Order values 0 to 3
            ' fix their sequence inside the timbrar wrapper element, whatever order they are
            ' written in here.
            Dim request As New timbrarRequest() With {.usuario = usuario, .password = password, .cfdi = cfdi, .zip = zip}
            ' Channel opens the client on first use, and the call blocks until the answer or a
            ' fault arrives. A SOAP fault surfaces as FaultException and a transport failure as
            ' CommunicationException. The client is not closed here, so whoever creates it must
            ' Close or Abort it.
            Return MyBase.Channel.timbrar(request).[return]
        End Function
    End Class

    <System.ServiceModel.MessageContractAttribute(WrapperName:="timbrar", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class timbrarRequest
        ''' <summary>
        ''' IsNullable=True makes XmlSerializer send a Nothing user as an element marked xsi:nil
        ''' instead of leaving the element out.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
        Public usuario As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
        Public password As String
        ''' <summary>
        ''' The bytes travel as base64 text and come back to bytes on the other side. Nothing goes
        ''' out as a nil element, not as an empty one.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", Order:=2), System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=True)>
        Public cfdi() As Byte
        ''' <summary>
        ''' zip has no IsNullable because a Boolean always has a value; False, the default, is sent
        ''' whenever the caller does not ask for ZIP handling.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", Order:=3)>
        Public zip As Boolean
    End Class

    <System.ServiceModel.MessageContractAttribute(WrapperName:="timbrarResponse", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class timbrarResponse
        ''' <summary>
        ''' When the service sends a nil return, this field stays Nothing and timbrar passes that
        ''' Nothing on, so callers must check it before reading status.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
        Public [return] As CFDICertificacion
    End Class

    ' The contract's other messages; the part sends none of them.
    <System.ServiceModel.MessageContractAttribute(WrapperName:="cancelarPorNotaCredito", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class cancelarPorNotaCreditoRequest
    End Class
    <System.ServiceModel.MessageContractAttribute(WrapperName:="cancelarPorNotaCreditoResponse", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class cancelarPorNotaCreditoResponse
    End Class
    <System.ServiceModel.MessageContractAttribute(WrapperName:="cancelarViaCSDAlmacenado", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class cancelarViaCSDAlmacenadoRequest
    End Class
    <System.ServiceModel.MessageContractAttribute(WrapperName:="cancelarViaCSDAlmacenadoResponse", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class cancelarViaCSDAlmacenadoResponse
    End Class
    <System.ServiceModel.MessageContractAttribute(WrapperName:="enviarSolicitudCancelacion", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class enviarSolicitudCancelacionRequest
    End Class
    <System.ServiceModel.MessageContractAttribute(WrapperName:="enviarSolicitudCancelacionResponse", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class enviarSolicitudCancelacionResponse
    End Class
    <System.ServiceModel.MessageContractAttribute(WrapperName:="cancelar", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class cancelarRequest
    End Class
    <System.ServiceModel.MessageContractAttribute(WrapperName:="cancelarResponse", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class cancelarResponse
    End Class
    <System.ServiceModel.MessageContractAttribute(WrapperName:="timbrarBase64", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class timbrarBase64Request
    End Class
    <System.ServiceModel.MessageContractAttribute(WrapperName:="timbrarBase64Response", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class timbrarBase64Response
    End Class
    <System.ServiceModel.MessageContractAttribute(WrapperName:="cancelarBase64", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class cancelarBase64Request
    End Class
    <System.ServiceModel.MessageContractAttribute(WrapperName:="cancelarBase64Response", WrapperNamespace:="http://timbrado.ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class cancelarBase64Response
    End Class

    ''' <summary>The service's answer: status 200 when the request was processed, and one result per CFDI sent.</summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com/xsd")>
    Partial Public Class CFDICertificacion
        ''' <summary>
        ''' XmlSerializer requires an Order on every serialized member once any member has one. For
        ''' that reason only statusSpecified, which is ignored, goes without an Order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True, Order:=0)>
        Public Property mensaje As String
        ''' <summary>
        ''' With XmlElement on an array, each result is a repeated resultados element directly under
        ''' the answer, with no wrapping array element. One CFDI sent gives one element; a ZIP of
        ''' several gives one element per CFDI.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("resultados", IsNullable:=True, Order:=1)>
        Public Property resultados As CFDIResultadoCertificacion()
        ''' <summary>
        ''' An Integer cannot be Nothing, so a missing status element leaves 0. Only statusSpecified
        ''' tells a missing status apart from a real one.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property status As Integer
        ''' <summary>
        ''' XmlSerializer's Specified convention: on reading it sets this to True when the status
        ''' element was present, and on writing it sends status only when this is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property statusSpecified As Boolean
    End Class

End Namespace

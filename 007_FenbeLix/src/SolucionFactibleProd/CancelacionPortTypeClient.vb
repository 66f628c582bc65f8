Namespace SolucionFactibleProd

    ''' <summary>Solución Factible's cancellation service (Axis2, SOAP 1.1): the operation Form1 calls.</summary>
    <System.ServiceModel.ServiceContractAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", ConfigurationName:="SolucionFactibleProd.CancelacionPortType")>
    Public Interface CancelacionPortType

        ''' <summary>
        ''' Action and ReplyAction must equal the service's SOAP actions. XmlSerializerFormat makes
        ''' WCF serialize with XmlSerializer, so the XmlElement attributes on the message classes
        ''' apply; SupportFaults lets SOAP faults arrive as FaultException.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:cancelarAsincrono", ReplyAction:="urn:cancelarAsincronoResponse"),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function cancelarAsincrono(ByVal request As cancelarAsincronoRequest) As cancelarAsincronoResponse
    End Interface

    <System.ServiceModel.MessageContractAttribute(WrapperName:="cancelarAsincrono", WrapperNamespace:="http://ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class cancelarAsincronoRequest
        ''' <summary>
        ''' Order sets this element's position inside the cancelarAsincrono wrapper, so reordering
        ''' or inserting fields changes the message sent. IsNullable makes a Nothing value go out as
        ''' an element marked xsi:nil instead of being left out.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
        Public usuario As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", Order:=1), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
        Public password As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", Order:=2), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
        Public uuid As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", Order:=3), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
        Public rfcEmisor As String
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", Order:=4), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
        Public emailRespuesta As String
        ''' <summary>
        ''' base64Binary: the DER bytes travel as base64 text inside the element; a Nothing array
        ''' becomes a nil element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", Order:=5), System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=True)>
        Public derCertCSD() As Byte
        ''' <summary>
        ''' The private key bytes are encoded the same way as the certificate just above.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", Order:=6), System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=True)>
        Public derKeyCSD() As Byte
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", Order:=7), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
        Public contrasenaCSD As String
        ''' <summary>
        ''' Written as one "properties" element per KeyValue, with no enclosing array element; an
        ''' empty array adds no element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", Order:=8), System.Xml.Serialization.XmlElementAttribute("properties", IsNullable:=True)>
        Public properties() As KeyValue
    End Class

    <System.ServiceModel.MessageContractAttribute(WrapperName:="cancelarAsincronoResponse", WrapperNamespace:="http://ws.cfdi.solucionfactible.com", IsWrapped:=True)>
    Partial Public Class cancelarAsincronoResponse
        ''' <summary>
        ''' Bracketed because return is a VB keyword; this field takes the service's result element,
        ''' and the client method below hands back only this field.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://ws.cfdi.solucionfactible.com", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
        Public [return] As CancelacionAsincronoResponse
    End Class

    Partial Public Class CancelacionPortTypeClient
        Inherits System.ServiceModel.ClientBase(Of CancelacionPortType)

        ''' <summary>endpointConfigurationName names a client endpoint of App.config.</summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            ' ClientBase builds the channel from the named client endpoint in configuration, whose
            ' contract must be SolucionFactibleProd.CancelacionPortType; a name that is not found
            ' makes the constructor throw.
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Flattens the call for callers: the nine arguments go into one request message and only
        ''' the return part comes back. Nothing is caught here, so faults and communication errors
        ''' reach the caller.
        ''' </summary>
        Public Function cancelarAsincrono(ByVal usuario As String, ByVal password As String, ByVal uuid As String, ByVal rfcEmisor As String, ByVal emailRespuesta As String, ByVal derCertCSD() As Byte, ByVal derKeyCSD() As Byte, ByVal contrasenaCSD As String, ByVal properties() As KeyValue) As CancelacionAsincronoResponse
            ' Each argument goes into the field of the same name; their position in the message is
            ' set by the Order values, not by this list.
            Dim request As New cancelarAsincronoRequest() With {.usuario = usuario, .password = password, .uuid = uuid, .rfcEmisor = rfcEmisor, .emailRespuesta = emailRespuesta,
                .derCertCSD = derCertCSD, .derKeyCSD = derKeyCSD, .contrasenaCSD = contrasenaCSD, .properties = properties}
            ' The first use of Channel opens the client if it is not already open; the call blocks
            ' until the reply comes, and a nil return element gives Nothing.
            Return MyBase.Channel.cancelarAsincrono(request).[return]
        End Function
    End Class

End Namespace

' Declares the callback delegates that SOAP client proxies use to report finished asynchronous
' calls. It also declares two WCF service contracts with matching operations, and one status
' enumeration carried in XML replies. Each delegate receives the sender proxy and a
' completion-args type resolved in its own namespace. Identically named delegates in different
' namespaces are therefore separate types, and a handler built for one namespace's args cannot be
' attached to another namespace's event. The two TimbradoPortType interfaces differ only in
' ConfigurationName. Nothing here holds state; behavior lives in the proxies that raise these
' delegates and in the channels built from the interfaces.
Namespace FactureHoy12
''' <summary>
''' Every delegate follows the event pattern: sender is the proxy that ran the call, and e is an
''' args type of the same name prefix, looked up unqualified in the enclosing namespace.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub CancelaOtroPACCompletedEventHandler(ByVal sender As Object, ByVal e As CancelaOtroPACCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub CancelarCFDICompletedEventHandler(ByVal sender As Object, ByVal e As CancelarCFDICompletedEventArgs)

''' <summary>
''' Cancelar, CancelarCFDI and CancelarEncodeCSDRevocado each have their own handler and args type,
''' so one handler method cannot be attached to all three events.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub CancelarCompletedEventHandler(ByVal sender As Object, ByVal e As CancelarCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub CancelarEncodeCSDRevocadoCompletedEventHandler(ByVal sender As Object, ByVal e As CancelarEncodeCSDRevocadoCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub EmitirTimbrarCompletedEventHandler(ByVal sender As Object, ByVal e As EmitirTimbrarCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub EmitirTimbrarPersonalizadoCompletedEventHandler(ByVal sender As Object, ByVal e As EmitirTimbrarPersonalizadoCompletedEventArgs)

''' <summary>
''' The Personalizado and Test variants of EmitirTimbrar also get args types separate from plain
''' EmitirTimbrar.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub EmitirTimbrarTestCompletedEventHandler(ByVal sender As Object, ByVal e As EmitirTimbrarTestCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub RecuperarAcuseCancelacionCompletedEventHandler(ByVal sender As Object, ByVal e As RecuperarAcuseCancelacionCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub RecuperarAcuseCompletedEventHandler(ByVal sender As Object, ByVal e As RecuperarAcuseCompletedEventArgs)

End Namespace

Namespace FactureHoy3_3Prueba
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub CodigoConfirmacionCompletedEventHandler(ByVal sender As Object, ByVal e As CodigoConfirmacionCompletedEventArgs)

''' <summary>
''' This EmitirTimbrarCompletedEventHandler is a separate type from the one in the namespace above,
''' because its args type resolves within this namespace.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub EmitirTimbrarCompletedEventHandler(ByVal sender As Object, ByVal e As EmitirTimbrarCompletedEventArgs)

End Namespace

Namespace FactureHoy40
''' <summary>
''' This namespace and the next each declare their own EmitirTimbrarCompletedEventHandler with the
''' same signature shape, but they are distinct types. Moving a caller from one proxy namespace to
''' the other means re-declaring its handlers against the other namespace's types.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub EmitirTimbrarCompletedEventHandler(ByVal sender As Object, ByVal e As EmitirTimbrarCompletedEventArgs)
End Namespace

Namespace FactureHoy40_Pruebas
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub EmitirTimbrarCompletedEventHandler(ByVal sender As Object, ByVal e As EmitirTimbrarCompletedEventArgs)
End Namespace

Namespace PaxPruebas
''' <summary>
''' The wcfRecepcionASMX proxy in this namespace declares its fnEnviarXMLCompleted event with this
''' delegate. Its handlers therefore receive this namespace's fnEnviarXMLCompletedEventArgs, whose
''' Result rethrows a stored error.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub fnEnviarXMLCompletedEventHandler(ByVal sender As Object, ByVal e As fnEnviarXMLCompletedEventArgs)

End Namespace

Namespace SolucionFactibleProd
''' <summary>
''' The Namespace setting fixes the XML namespace of the messages. ConfigurationName is the name
''' that an endpoint's contract setting must use to bind to this interface. XmlSerializerFormat on
''' each operation makes the request and response types go through XmlSerializer rather than
''' DataContractSerializer.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", ConfigurationName:="SolucionFactibleProd.TimbradoPortType")>  _
Public Interface TimbradoPortType
    
    ''' <summary>
    ''' Each operation takes one request object and returns one response object. Action must equal
    ''' the SOAP action the server dispatches on and ReplyAction the one it answers with, or the
    ''' call faults.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="urn:cancelarPorNotaCredito", ReplyAction:="urn:cancelarPorNotaCreditoResponse")>  _
    <System.ServiceModel.XmlSerializerFormatAttribute()>  _
    Function cancelarPorNotaCredito(ByVal request As cancelarPorNotaCreditoRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> cancelarPorNotaCreditoResponse
    
    ''' <summary>
    ''' The MessageParameterAttribute on each return type maps the result under the part name
    ''' "return".
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="urn:cancelarViaCSDAlmacenado", ReplyAction:="urn:cancelarViaCSDAlmacenadoResponse")>  _
    <System.ServiceModel.XmlSerializerFormatAttribute()>  _
    Function cancelarViaCSDAlmacenado(ByVal request As cancelarViaCSDAlmacenadoRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> cancelarViaCSDAlmacenadoResponse
    
    <System.ServiceModel.OperationContractAttribute(Action:="urn:enviarSolicitudCancelacion", ReplyAction:="urn:enviarSolicitudCancelacionResponse")>  _
    <System.ServiceModel.XmlSerializerFormatAttribute()>  _
    Function enviarSolicitudCancelacion(ByVal request As enviarSolicitudCancelacionRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> enviarSolicitudCancelacionResponse
    
    <System.ServiceModel.OperationContractAttribute(Action:="urn:cancelar", ReplyAction:="urn:cancelarResponse")>  _
    <System.ServiceModel.XmlSerializerFormatAttribute()>  _
    Function cancelar(ByVal request As cancelarRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> cancelarResponse
    
    ''' <summary>
    ''' The Base64 operations pair with plain ones (timbrar with timbrarBase64, cancelar with
    ''' cancelarBase64). Each has its own request and response types, so switching between them
    ''' means building a different request object.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="urn:timbrarBase64", ReplyAction:="urn:timbrarBase64Response")>  _
    <System.ServiceModel.XmlSerializerFormatAttribute()>  _
    Function timbrarBase64(ByVal request As timbrarBase64Request) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> timbrarBase64Response
    
    <System.ServiceModel.OperationContractAttribute(Action:="urn:timbrar", ReplyAction:="urn:timbrarResponse")>  _
    <System.ServiceModel.XmlSerializerFormatAttribute()>  _
    Function timbrar(ByVal request As timbrarRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> timbrarResponse
    
    <System.ServiceModel.OperationContractAttribute(Action:="urn:cancelarBase64", ReplyAction:="urn:cancelarBase64Response")>  _
    <System.ServiceModel.XmlSerializerFormatAttribute()>  _
    Function cancelarBase64(ByVal request As cancelarBase64Request) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> cancelarBase64Response
End Interface
End Namespace

Namespace SolucionFactibleTest
''' <summary>
''' This contract matches the one above member for member and action for action; only
''' ConfigurationName differs, so a separate endpoint entry can bind it. A change to one interface
''' needs mirroring in the other to keep the two contracts in step.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute([Namespace]:="http://timbrado.ws.cfdi.solucionfactible.com", ConfigurationName:="SolucionFactibleTest.TimbradoPortType")>  _
Public Interface TimbradoPortType
    
    <System.ServiceModel.OperationContractAttribute(Action:="urn:cancelarPorNotaCredito", ReplyAction:="urn:cancelarPorNotaCreditoResponse")>  _
    <System.ServiceModel.XmlSerializerFormatAttribute()>  _
    Function cancelarPorNotaCredito(ByVal request As cancelarPorNotaCreditoRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> cancelarPorNotaCreditoResponse
    
    <System.ServiceModel.OperationContractAttribute(Action:="urn:cancelarViaCSDAlmacenado", ReplyAction:="urn:cancelarViaCSDAlmacenadoResponse")>  _
    <System.ServiceModel.XmlSerializerFormatAttribute()>  _
    Function cancelarViaCSDAlmacenado(ByVal request As cancelarViaCSDAlmacenadoRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> cancelarViaCSDAlmacenadoResponse
    
    <System.ServiceModel.OperationContractAttribute(Action:="urn:enviarSolicitudCancelacion", ReplyAction:="urn:enviarSolicitudCancelacionResponse")>  _
    <System.ServiceModel.XmlSerializerFormatAttribute()>  _
    Function enviarSolicitudCancelacion(ByVal request As enviarSolicitudCancelacionRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> enviarSolicitudCancelacionResponse
    
    <System.ServiceModel.OperationContractAttribute(Action:="urn:cancelar", ReplyAction:="urn:cancelarResponse")>  _
    <System.ServiceModel.XmlSerializerFormatAttribute()>  _
    Function cancelar(ByVal request As cancelarRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> cancelarResponse
    
    <System.ServiceModel.OperationContractAttribute(Action:="urn:timbrarBase64", ReplyAction:="urn:timbrarBase64Response")>  _
    <System.ServiceModel.XmlSerializerFormatAttribute()>  _
    Function timbrarBase64(ByVal request As timbrarBase64Request) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> timbrarBase64Response
    
    <System.ServiceModel.OperationContractAttribute(Action:="urn:timbrar", ReplyAction:="urn:timbrarResponse")>  _
    <System.ServiceModel.XmlSerializerFormatAttribute()>  _
    Function timbrar(ByVal request As timbrarRequest) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> timbrarResponse
    
    <System.ServiceModel.OperationContractAttribute(Action:="urn:cancelarBase64", ReplyAction:="urn:cancelarBase64Response")>  _
    <System.ServiceModel.XmlSerializerFormatAttribute()>  _
    Function cancelarBase64(ByVal request As cancelarBase64Request) As <System.ServiceModel.MessageParameterAttribute(Name:="return")> cancelarBase64Response
End Interface
End Namespace

Namespace com.facturehoy.pruebasclientes
''' <summary>
''' This set matches the first namespace's nine handlers, except that it has no
''' EmitirTimbrarPersonalizado or EmitirTimbrarTest handler, which leaves seven.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub CancelaOtroPACCompletedEventHandler(ByVal sender As Object, ByVal e As CancelaOtroPACCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub CancelarCFDICompletedEventHandler(ByVal sender As Object, ByVal e As CancelarCFDICompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub CancelarCompletedEventHandler(ByVal sender As Object, ByVal e As CancelarCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub CancelarEncodeCSDRevocadoCompletedEventHandler(ByVal sender As Object, ByVal e As CancelarEncodeCSDRevocadoCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub EmitirTimbrarCompletedEventHandler(ByVal sender As Object, ByVal e As EmitirTimbrarCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub RecuperarAcuseCancelacionCompletedEventHandler(ByVal sender As Object, ByVal e As RecuperarAcuseCancelacionCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub RecuperarAcuseCompletedEventHandler(ByVal sender As Object, ByVal e As RecuperarAcuseCompletedEventArgs)

End Namespace

Namespace com.facturehoy.wsprod31
''' <summary>
''' This set holds CodigoConfirmacion and EmitirTimbrar, like the earlier two-delegate set, plus the
''' two RecuperarAcuse handlers.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub CodigoConfirmacionCompletedEventHandler(ByVal sender As Object, ByVal e As CodigoConfirmacionCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub EmitirTimbrarCompletedEventHandler(ByVal sender As Object, ByVal e As EmitirTimbrarCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub RecuperarAcuseCancelacionCompletedEventHandler(ByVal sender As Object, ByVal e As RecuperarAcuseCancelacionCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub RecuperarAcuseCompletedEventHandler(ByVal sender As Object, ByVal e As RecuperarAcuseCompletedEventArgs)

End Namespace

Namespace mx.Pax
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub fnEnviarXMLCompletedEventHandler(ByVal sender As Object, ByVal e As fnEnviarXMLCompletedEventArgs)

End Namespace

Namespace mx.invoiceone
''' <summary>
''' XmlSerializer writes and reads each value by its member name, so renaming a member changes the
''' text expected on the wire. A reply naming a member that isn't declared here makes
''' deserialization throw. Serializable opens the type to runtime serialization, which stores the
''' underlying integer instead of the name.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0"), _
 System.SerializableAttribute()> _
Public Enum EnumCancelado
    ''' <summary>
    ''' No values are assigned, so members number from 0 in declaration order: NoValido = 0,
    ''' Cancelado = 1, and FechaInferiorAEnero = 23. Inserting or reordering members shifts every
    ''' later value for any code that stores or compares the integers.
    ''' </summary>
    NoValido
    Cancelado
    ''' <summary>
    ''' PreviamenteCancelado (2) is a member distinct from Cancelado (1), so a test for equality
    ''' with Cancelado alone does not match it.
    ''' </summary>
    PreviamenteCancelado
    NoCorrespondeAlEmisor
    NoAplicableParaCancelacion
    UUIDNoExiste
    ''' <summary>
    ''' The numeric suffix belongs only to the name: NoIdentificado206 has the underlying value 6,
    ''' and the five NoIdentificado members run from 6 to 10.
    ''' </summary>
    NoIdentificado206
    NoIdentificado207
    NoIdentificado208
    NoIdentificado209
    NoIdentificado210
    NoVerificado
    UsuarioNoExiste
    NoCumpleConEstandarXSD
    SelloDelEmisorInvalido
    CSDEmisorNoCorrespondeRFC
    CSDEmisorRevocado
    FechaEmisionFueraDeVigencia
    CSDesFIEL
    TimbrePrevio
    CSDNoValidoPorSAT
    FechaMayor72Horas
    RFCSinValidesDeObligacion
    FechaInferiorAEnero
End Enum

''' <summary>
''' Most operations here come in pairs with a Prueba or Pruebas counterpart:
''' ObtenerCFDI/ObtenerCFDIPrueba, ObtenerTFD/ObtenerTFDPrueba, cancelaCFDI/cancelaCFDIPruebas and
''' cancelaSAT/cancelaSATPruebas. Each member of a pair has its own args type.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub ObtenerCFDICompletedEventHandler(ByVal sender As Object, ByVal e As ObtenerCFDICompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub ObtenerCFDIPruebaCompletedEventHandler(ByVal sender As Object, ByVal e As ObtenerCFDIPruebaCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub ObtenerTFDCompletedEventHandler(ByVal sender As Object, ByVal e As ObtenerTFDCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub ObtenerTFDPruebaCompletedEventHandler(ByVal sender As Object, ByVal e As ObtenerTFDPruebaCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub cancelaCFDICompletedEventHandler(ByVal sender As Object, ByVal e As cancelaCFDICompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub cancelaCFDIPruebasCompletedEventHandler(ByVal sender As Object, ByVal e As cancelaCFDIPruebasCompletedEventArgs)

''' <summary>
''' cancelaCFDI_PEM is a third cancelaCFDI variant and has no test counterpart in this set.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub cancelaCFDI_PEMCompletedEventHandler(ByVal sender As Object, ByVal e As cancelaCFDI_PEMCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub cancelaSATCompletedEventHandler(ByVal sender As Object, ByVal e As cancelaSATCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub cancelaSATPruebasCompletedEventHandler(ByVal sender As Object, ByVal e As cancelaSATPruebasCompletedEventArgs)

''' <summary>
''' obtenerCFDIconReferencia, obtenerInfoIntegrador and obtieneFecha complete the set, none with a
''' test counterpart.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub obtenerCFDIconReferenciaCompletedEventHandler(ByVal sender As Object, ByVal e As obtenerCFDIconReferenciaCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub obtenerInfoIntegradorCompletedEventHandler(ByVal sender As Object, ByVal e As obtenerInfoIntegradorCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")> _
Public Delegate Sub obtieneFechaCompletedEventHandler(ByVal sender As Object, ByVal e As obtieneFechaCompletedEventArgs)

End Namespace

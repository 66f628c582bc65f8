''' <summary>
''' Declares three WCF service contracts: an older one whose calls return Timbrador.Xml, and two
''' newer ones that are identical to each other. The newer contracts add an origen argument to
''' TimbrarCfdi, cancel through a whole XML document, add RecuperarTfd and RecuperarAcuseEnvio, and
''' give every operation a Task-returning twin. No contract namespace is set, so the default one
''' appears in every Action. With no MessageParameter attributes, the parameter names themselves
''' become the message element names, so renaming a parameter changes what the server receives.
''' Clients select an interface through the ConfigurationName that endpoint configuration refers to.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"), _
 System.ServiceModel.ServiceContractAttribute(ConfigurationName:="IDetecnoPac")> _
Public Interface IDetecnoPac

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/TimbrarCfdi", ReplyAction:="http://tempuri.org/IDetecnoPac/TimbrarCfdiResponse")> _
    Function TimbrarCfdi(ByVal usuario As String, ByVal password As String, ByVal cfdi As String) As Timbrador.Xml

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/CancelarCfdi", ReplyAction:="http://tempuri.org/IDetecnoPac/CancelarCfdiResponse")> _
    Function CancelarCfdi(ByVal usuario As String, ByVal password As String, ByVal rfcEmisor As String, ByVal uuid As String) As Timbrador.Xml

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/ConsultarEstatusCancelacion", ReplyAction:="http://tempuri.org/IDetecnoPac/ConsultarEstatusCancelacionResponse")> _
    Function ConsultarEstatusCancelacion(ByVal usuario As String, ByVal password As String, ByVal rfcEmisor As String, ByVal uuid As String) As Timbrador.Xml

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/ObtenerHoraServidor", ReplyAction:="http://tempuri.org/IDetecnoPac/ObtenerHoraServidorResponse")> _
    Function ObtenerHoraServidor() As Timbrador.Xml
End Interface

Namespace Detecno2025
''' <summary>
''' Compared with the top-level IDetecnoPac, this contract drops CancelarCfdi and
''' ConsultarEstatusCancelacion and adds an origen argument. Its results use the unqualified Xml
''' type instead of Timbrador.Xml.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 System.ServiceModel.ServiceContractAttribute(ConfigurationName:="Detecno2025.IDetecnoPac")> _
Public Interface IDetecnoPac

    ''' <summary>
    ''' Each operation appears twice under one Action. WCF treats the Task-returning method whose
    ''' name ends in Async as the asynchronous form of the same operation, so both send identical
    ''' messages and the caller chooses a blocking or an awaitable call.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/TimbrarCfdi", ReplyAction:="http://tempuri.org/IDetecnoPac/TimbrarCfdiResponse")> _
    Function TimbrarCfdi(usuario As String, password As String, cfdi As String, origen As String) As Xml

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/TimbrarCfdi", ReplyAction:="http://tempuri.org/IDetecnoPac/TimbrarCfdiResponse")> _
    Function TimbrarCfdiAsync(usuario As String, password As String, cfdi As String, origen As String) As System.Threading.Tasks.Task(Of Xml)

    ''' <summary>
    ''' Where the older CancelarCfdi took a uuid, CancelacionCfdiConXML takes xmlCancelacion, so the
    ''' caller supplies the whole cancellation document as one string.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/CancelacionCfdiConXML", ReplyAction:="http://tempuri.org/IDetecnoPac/CancelacionCfdiConXMLResponse")> _
    Function CancelacionCfdiConXML(usuario As String, password As String, rfcEmisor As String, xmlCancelacion As String) As Xml

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/CancelacionCfdiConXML", ReplyAction:="http://tempuri.org/IDetecnoPac/CancelacionCfdiConXMLResponse")> _
    Function CancelacionCfdiConXMLAsync(usuario As String, password As String, rfcEmisor As String, xmlCancelacion As String) As System.Threading.Tasks.Task(Of Xml)

    ''' <summary>
    ''' RecuperarTfd and RecuperarAcuseEnvio return their own result types, XmlRecuperacion and
    ''' XmlRecuperacionAcuseEnvio, instead of Xml. Code that handles replies cannot treat every call
    ''' alike.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/RecuperarTfd", ReplyAction:="http://tempuri.org/IDetecnoPac/RecuperarTfdResponse")> _
    Function RecuperarTfd(usuario As String, password As String, docId As String, uuid As String) As XmlRecuperacion

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/RecuperarTfd", ReplyAction:="http://tempuri.org/IDetecnoPac/RecuperarTfdResponse")> _
    Function RecuperarTfdAsync(usuario As String, password As String, docId As String, uuid As String) As System.Threading.Tasks.Task(Of XmlRecuperacion)

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/RecuperarAcuseEnvio", ReplyAction:="http://tempuri.org/IDetecnoPac/RecuperarAcuseEnvioResponse")> _
    Function RecuperarAcuseEnvio(usuario As String, password As String, uuid As String) As XmlRecuperacionAcuseEnvio

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/RecuperarAcuseEnvio", ReplyAction:="http://tempuri.org/IDetecnoPac/RecuperarAcuseEnvioResponse")> _
    Function RecuperarAcuseEnvioAsync(usuario As String, password As String, uuid As String) As System.Threading.Tasks.Task(Of XmlRecuperacionAcuseEnvio)

    ''' <summary>
    ''' ObtenerHoraServidor takes no arguments, not even the usuario/password pair that every other
    ''' call here carries.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/ObtenerHoraServidor", ReplyAction:="http://tempuri.org/IDetecnoPac/ObtenerHoraServidorResponse")> _
    Function ObtenerHoraServidor() As Xml

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/ObtenerHoraServidor", ReplyAction:="http://tempuri.org/IDetecnoPac/ObtenerHoraServidorResponse")> _
    Function ObtenerHoraServidorAsync() As System.Threading.Tasks.Task(Of Xml)
End Interface

End Namespace

Namespace DetecnoPruebas2025
''' <summary>
''' This contract has the same members, actions and signatures as the Detecno2025 contract; only
''' ConfigurationName differs, so a separate endpoint entry can point it at its own server. Edits to
''' one contract need mirroring in the other.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 System.ServiceModel.ServiceContractAttribute(ConfigurationName:="DetecnoPruebas2025.IDetecnoPac")> _
Public Interface IDetecnoPac

    ''' <summary>
    ''' As in the other contract, origen travels as its own element, named after the parameter.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/TimbrarCfdi", ReplyAction:="http://tempuri.org/IDetecnoPac/TimbrarCfdiResponse")> _
    Function TimbrarCfdi(usuario As String, password As String, cfdi As String, origen As String) As Xml

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/TimbrarCfdi", ReplyAction:="http://tempuri.org/IDetecnoPac/TimbrarCfdiResponse")> _
    Function TimbrarCfdiAsync(usuario As String, password As String, cfdi As String, origen As String) As System.Threading.Tasks.Task(Of Xml)

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/CancelacionCfdiConXML", ReplyAction:="http://tempuri.org/IDetecnoPac/CancelacionCfdiConXMLResponse")> _
    Function CancelacionCfdiConXML(usuario As String, password As String, rfcEmisor As String, xmlCancelacion As String) As Xml

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/CancelacionCfdiConXML", ReplyAction:="http://tempuri.org/IDetecnoPac/CancelacionCfdiConXMLResponse")> _
    Function CancelacionCfdiConXMLAsync(usuario As String, password As String, rfcEmisor As String, xmlCancelacion As String) As System.Threading.Tasks.Task(Of Xml)

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/RecuperarTfd", ReplyAction:="http://tempuri.org/IDetecnoPac/RecuperarTfdResponse")> _
    Function RecuperarTfd(usuario As String, password As String, docId As String, uuid As String) As XmlRecuperacion

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/RecuperarTfd", ReplyAction:="http://tempuri.org/IDetecnoPac/RecuperarTfdResponse")> _
    Function RecuperarTfdAsync(usuario As String, password As String, docId As String, uuid As String) As System.Threading.Tasks.Task(Of XmlRecuperacion)

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/RecuperarAcuseEnvio", ReplyAction:="http://tempuri.org/IDetecnoPac/RecuperarAcuseEnvioResponse")> _
    Function RecuperarAcuseEnvio(usuario As String, password As String, uuid As String) As XmlRecuperacionAcuseEnvio

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/RecuperarAcuseEnvio", ReplyAction:="http://tempuri.org/IDetecnoPac/RecuperarAcuseEnvioResponse")> _
    Function RecuperarAcuseEnvioAsync(usuario As String, password As String, uuid As String) As System.Threading.Tasks.Task(Of XmlRecuperacionAcuseEnvio)

    ''' <summary>
    ''' Each sync and Async twin must keep matching parameter lists and result types. If they drift
    ''' apart, WCF rejects the contract when the channel is built.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/ObtenerHoraServidor", ReplyAction:="http://tempuri.org/IDetecnoPac/ObtenerHoraServidorResponse")> _
    Function ObtenerHoraServidor() As Xml

    <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDetecnoPac/ObtenerHoraServidor", ReplyAction:="http://tempuri.org/IDetecnoPac/ObtenerHoraServidorResponse")> _
    Function ObtenerHoraServidorAsync() As System.Threading.Tasks.Task(Of Xml)
End Interface

End Namespace

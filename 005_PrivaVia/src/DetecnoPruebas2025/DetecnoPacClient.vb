' Client proxy for the IDetecnoPac service contract: each public method hands its arguments
' unchanged to the channel that ClientBase builds, and returns the service's reply either directly
' or wrapped in a Task. Replies arrive as the Xml, XmlRecuperacion and XmlRecuperacionAcuseEnvio
' data contracts of this namespace. The constructor fixes the binding and address, and the channel
' is built from them on first use. The user name and password are sent as ordinary parameters on
' each call, not set once on the client.
Imports System.CodeDom.Compiler
Imports System.ServiceModel

Namespace DetecnoPruebas2025
    ''' <summary>
    ''' Implementación de un Proxy para hacer consumo de un servicio.
    ''' </summary>
    <GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), DebuggerStepThroughAttribute()> _
    Public Class DetecnoPacClient
        Inherits ClientBase(Of PrivaVia.DetecnoPruebas2025.IDetecnoPac)
        Implements PrivaVia.DetecnoPruebas2025.IDetecnoPac

        ''' <summary>
        ''' Uses the one endpoint configured for IDetecnoPac in the application configuration.
        ''' ClientBase throws if no endpoint matches or if more than one does.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Picks a named endpoint element from configuration, which supplies both the binding and
        ''' the address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Takes the binding and behaviors from the named endpoint but replaces its address with
        ''' the given URI text.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Same as the string overload, except that an EndpointAddress can also carry identity and
        ''' headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Builds the client entirely in code, so no configuration entry is read.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Blocks until the reply arrives. A service fault or a communication error reaches the
        ''' caller as an exception raised here.
        ''' </summary>
        Public Function TimbrarCfdi(ByVal usuario As String, ByVal password As String, ByVal cfdi As String, ByVal origen As String) As Xml Implements PrivaVia.DetecnoPruebas2025.IDetecnoPac.TimbrarCfdi
            Return MyBase.Channel.TimbrarCfdi(usuario, password, cfdi, origen)
        End Function

        ''' <summary>
        ''' Returns a Task at once. Errors from the service appear when that Task is awaited.
        ''' </summary>
        Public Function TimbrarCfdiAsync(ByVal usuario As String, ByVal password As String, ByVal cfdi As String, ByVal origen As String) As System.Threading.Tasks.Task(Of Xml) Implements PrivaVia.DetecnoPruebas2025.IDetecnoPac.TimbrarCfdiAsync
            Return MyBase.Channel.TimbrarCfdiAsync(usuario, password, cfdi, origen)
        End Function

        Public Function CancelacionCfdiConXML(ByVal usuario As String, ByVal password As String, ByVal rfcEmisor As String, ByVal xmlCancelacion As String) As Xml Implements PrivaVia.DetecnoPruebas2025.IDetecnoPac.CancelacionCfdiConXML
            Return MyBase.Channel.CancelacionCfdiConXML(usuario, password, rfcEmisor, xmlCancelacion)
        End Function

        Public Function CancelacionCfdiConXMLAsync(ByVal usuario As String, ByVal password As String, ByVal rfcEmisor As String, ByVal xmlCancelacion As String) As System.Threading.Tasks.Task(Of Xml) Implements PrivaVia.DetecnoPruebas2025.IDetecnoPac.CancelacionCfdiConXMLAsync
            Return MyBase.Channel.CancelacionCfdiConXMLAsync(usuario, password, rfcEmisor, xmlCancelacion)
        End Function

        ''' <summary>
        ''' Identifies the document by both docId and uuid, and answers with XmlRecuperacion rather
        ''' than Xml.
        ''' </summary>
        Public Function RecuperarTfd(ByVal usuario As String, ByVal password As String, ByVal docId As String, ByVal uuid As String) As XmlRecuperacion Implements PrivaVia.DetecnoPruebas2025.IDetecnoPac.RecuperarTfd
            Return MyBase.Channel.RecuperarTfd(usuario, password, docId, uuid)
        End Function

        Public Function RecuperarTfdAsync(ByVal usuario As String, ByVal password As String, ByVal docId As String, ByVal uuid As String) As System.Threading.Tasks.Task(Of XmlRecuperacion) Implements PrivaVia.DetecnoPruebas2025.IDetecnoPac.RecuperarTfdAsync
            Return MyBase.Channel.RecuperarTfdAsync(usuario, password, docId, uuid)
        End Function

        ''' <summary>
        ''' Needs only the uuid besides the credentials, and answers with XmlRecuperacionAcuseEnvio.
        ''' </summary>
        Public Function RecuperarAcuseEnvio(ByVal usuario As String, ByVal password As String, ByVal uuid As String) As XmlRecuperacionAcuseEnvio Implements PrivaVia.DetecnoPruebas2025.IDetecnoPac.RecuperarAcuseEnvio
            Return MyBase.Channel.RecuperarAcuseEnvio(usuario, password, uuid)
        End Function

        Public Function RecuperarAcuseEnvioAsync(ByVal usuario As String, ByVal password As String, ByVal uuid As String) As System.Threading.Tasks.Task(Of XmlRecuperacionAcuseEnvio) Implements PrivaVia.DetecnoPruebas2025.IDetecnoPac.RecuperarAcuseEnvioAsync
            Return MyBase.Channel.RecuperarAcuseEnvioAsync(usuario, password, uuid)
        End Function

        ''' <summary>
        ''' Takes no credentials, unlike every other operation of this client.
        ''' </summary>
        Public Function ObtenerHoraServidor() As Xml Implements PrivaVia.DetecnoPruebas2025.IDetecnoPac.ObtenerHoraServidor
            Return MyBase.Channel.ObtenerHoraServidor()
        End Function

        Public Function ObtenerHoraServidorAsync() As System.Threading.Tasks.Task(Of Xml) Implements PrivaVia.DetecnoPruebas2025.IDetecnoPac.ObtenerHoraServidorAsync
            Return MyBase.Channel.ObtenerHoraServidorAsync()
        End Function
    End Class
End Namespace

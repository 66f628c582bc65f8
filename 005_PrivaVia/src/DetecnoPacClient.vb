' A WCF client proxy for the IDetecnoPac service contract, where each operation passes its
' arguments unchanged to the channel that ClientBase provides and returns the service's
' Timbrador.Xml reply. The constructors differ only in how ClientBase locates the endpoint: from
' default configuration, from a named endpoint entry, with an address override, or from an
' explicit binding and address. The stamping, cancellation and cancellation-status calls carry
' user and password on every request, while the server-time call takes no arguments.
Imports System.CodeDom.Compiler
Imports System.Diagnostics
Imports System.ServiceModel
Imports System.ServiceModel.Description

<GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 DebuggerStepThroughAttribute()>  _
Public Class DetecnoPacClient
    Inherits ServiceModel.ClientBase(Of PrivaVia.IDetecnoPac)
    Implements PrivaVia.IDetecnoPac

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub

    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub

    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub

    Public Sub New(ByVal binding As ServiceModel.Channels.Binding, ByVal remoteAddress As ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub

    Public Function TimbrarCfdi(ByVal usuario As String, ByVal password As String, ByVal cfdi As String) As PrivaVia.Timbrador.Xml Implements IDetecnoPac.TimbrarCfdi
        ' Nothing is caught here, so any communication error or service fault reaches the caller
        ' as an exception.
        Return MyBase.Channel.TimbrarCfdi(usuario, password, cfdi)
    End Function

    Public Function CancelarCfdi(ByVal usuario As String, ByVal password As String, ByVal rfcEmisor As String, ByVal uuid As String) As PrivaVia.Timbrador.Xml Implements IDetecnoPac.CancelarCfdi
        Return MyBase.Channel.CancelarCfdi(usuario, password, rfcEmisor, uuid)
    End Function

    Public Function ConsultarEstatusCancelacion(ByVal usuario As String, ByVal password As String, ByVal rfcEmisor As String, ByVal uuid As String) As PrivaVia.Timbrador.Xml Implements IDetecnoPac.ConsultarEstatusCancelacion
        Return MyBase.Channel.ConsultarEstatusCancelacion(usuario, password, rfcEmisor, uuid)
    End Function

    Public Function ObtenerHoraServidor() As PrivaVia.Timbrador.Xml Implements IDetecnoPac.ObtenerHoraServidor
        Return MyBase.Channel.ObtenerHoraServidor()
    End Function
End Class

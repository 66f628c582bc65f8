' Declarations the other PAC branches need so that Form1 compiles (FACTURE HOY, INVOICE ONE,
' SIISARH SF, BANBAJIO). Their clients are not written yet: each call says the link is in
' development, as Form1 does for an unknown PAC.
Friend Module EnDesarrollo
    Friend Function Falta() As Exception
        Return New NotSupportedException("El tipo de enlace esta en desarrollo")
    End Function
End Module

''' <summary>Base of the completed-call arguments of the SOAP clients below.</summary>
Public MustInherit Class ResultadoAsincrono
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    Protected ReadOnly results As Object()
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(e, c, s)
        results = r
    End Sub
End Class

Namespace FactureHoy12
Public Class CancelaOtroPACCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class CancelarCFDICompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class CancelarCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class CancelarEncodeCSDRevocadoCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class EmitirTimbrarCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class EmitirTimbrarPersonalizadoCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class EmitirTimbrarTestCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class RecuperarAcuseCancelacionCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class RecuperarAcuseCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class WsEmisionTimbradoService
    Public Function EmitirTimbrar(usuario As String, contrasena As String, servicio As Integer, archivo As Byte()) As Object
        Throw Falta()
    End Function
End Class
End Namespace

Namespace FactureHoy3_3Prueba
Public Class CodigoConfirmacionCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class EmitirTimbrarCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class WsEmisionTimbrado33
    Public Function EmitirTimbrar(usuario As String, contrasena As String, servicio As Integer, archivo As Byte()) As Object
        Throw Falta()
    End Function
End Class
End Namespace

Namespace FactureHoy40
Public Class EmitirTimbrarCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class WsEmisionTimbrado40
    Public Function EmitirTimbrar(usuario As String, contrasena As String, servicio As Integer, archivo As Byte()) As Object
        Throw Falta()
    End Function
End Class
End Namespace

Namespace FactureHoy40_Pruebas
Public Class EmitirTimbrarCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class WsEmisionTimbrado40
    Public Function EmitirTimbrar(usuario As String, contrasena As String, servicio As Integer, archivo As Byte()) As Object
        Throw Falta()
    End Function
End Class
End Namespace

Namespace com.facturehoy.pruebasclientes
Public Class CancelaOtroPACCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class CancelarCFDICompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class CancelarCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class CancelarEncodeCSDRevocadoCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class EmitirTimbrarCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class RecuperarAcuseCancelacionCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class RecuperarAcuseCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class WsEmisionTimbradoService
    Public Function EmitirTimbrar(usuario As String, contrasena As String, servicio As Integer, archivo As Byte()) As Object
        Throw Falta()
    End Function
End Class
End Namespace

Namespace com.facturehoy.wsprod31
Public Class CodigoConfirmacionCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class EmitirTimbrarCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class RecuperarAcuseCancelacionCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class RecuperarAcuseCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class WsEmisionTimbrado33
    Public Function EmitirTimbrar(usuario As String, contrasena As String, servicio As Integer, archivo As Byte()) As Object
        Throw Falta()
    End Function
End Class
End Namespace

Namespace mx.invoiceone
Public Class ObtenerCFDICompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class ObtenerCFDIPruebaCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class ObtenerTFDCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class ObtenerTFDPruebaCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class cancelaCFDICompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class cancelaCFDIPruebasCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class cancelaCFDI_PEMCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class cancelaSATCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class cancelaSATPruebasCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class obtenerCFDIconReferenciaCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class obtenerInfoIntegradorCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class obtieneFechaCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class obtieneNumeroCertificadoPACCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class recuperaComprobanteXMLCompletedEventArgs : Inherits Global.PrivaVia.ResultadoAsincrono
    Friend Sub New(r As Object(), e As Exception, c As Boolean, s As Object)
        MyBase.New(r, e, c, s)
    End Sub
End Class
Public Class IOAcuseTimbradoCfdi
    Public Property Xml As String
End Class
Public Class IOAcuseCancelacion : End Class
Public Class InfoIntegrador : End Class
Public Class SoapHeaderAplicativoGratuito : Inherits System.Web.Services.Protocols.SoapHeader : End Class
End Namespace

Namespace SolucionFactibleProd
Public Class cancelarPorNotaCreditoRequest : End Class
Public Class cancelarPorNotaCreditoResponse : End Class
Public Class cancelarViaCSDAlmacenadoRequest : End Class
Public Class cancelarViaCSDAlmacenadoResponse : End Class
Public Class enviarSolicitudCancelacionRequest : End Class
Public Class enviarSolicitudCancelacionResponse : End Class
Public Class cancelarRequest : End Class
Public Class cancelarResponse : End Class
Public Class timbrarBase64Request : End Class
Public Class timbrarBase64Response : End Class
Public Class timbrarRequest : End Class
Public Class timbrarResponse : End Class
Public Class cancelarBase64Request : End Class
Public Class cancelarBase64Response : End Class
Public Class TimbradoPortTypeClient
    Public Sub New(endpointConfigurationName As String)
    End Sub
    Public Function timbrar(usuario As String, password As String, cfdi As Byte(), zip As Boolean) As CFDICertificacion
        Throw Falta()
    End Function
End Class
Public Class CFDICertificacion
    Public Property status As String
    Public Property mensaje As String
    Public Property resultados As CFDIResultadoCertificacion()
End Class
End Namespace

Namespace SolucionFactibleTest
Public Class cancelarPorNotaCreditoRequest : End Class
Public Class cancelarPorNotaCreditoResponse : End Class
Public Class cancelarViaCSDAlmacenadoRequest : End Class
Public Class cancelarViaCSDAlmacenadoResponse : End Class
Public Class enviarSolicitudCancelacionRequest : End Class
Public Class enviarSolicitudCancelacionResponse : End Class
Public Class cancelarRequest : End Class
Public Class cancelarResponse : End Class
Public Class timbrarBase64Request : End Class
Public Class timbrarBase64Response : End Class
Public Class timbrarRequest : End Class
Public Class timbrarResponse : End Class
Public Class cancelarBase64Request : End Class
Public Class cancelarBase64Response : End Class
Public Class TimbradoPortTypeClient
    Public Sub New(endpointConfigurationName As String)
    End Sub
    Public Function timbrar(usuario As String, password As String, cfdi As Byte(), zip As Boolean) As CFDICertificacion
        Throw Falta()
    End Function
End Class
Public Class CFDICertificacion
    Public Property status As String
    Public Property mensaje As String
    Public Property resultados As CFDIResultadoCertificacion()
End Class
Public Class CFDIResultadoCertificacion
    Public Property status As String
    Public Property mensaje As String
    Public Property cfdiTimbrado As Byte()
End Class
End Namespace

Public Class BanBajio
    Public Shared Function Timbrar(usuario As String, contrasena As String, archivo As String, ruta As String, ambiente As String) As Array
        Throw Falta()
    End Function
End Class

Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace mx.invoiceone
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub obtieneNumeroCertificadoPACCompletedEventHandler(ByVal sender As Object, ByVal e As obtieneNumeroCertificadoPACCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub recuperaComprobanteXMLCompletedEventHandler(ByVal sender As Object, ByVal e As recuperaComprobanteXMLCompletedEventArgs)
    
End Namespace

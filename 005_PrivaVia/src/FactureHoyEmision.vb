''' <summary>
''' SOAP client of Facture Hoy's CFDI stamping services: the one operation the part calls. The six clients
''' (CFDI 3.2, 3.3 and 4.0, test and production; see the Reference.vb files) inherit it and only pass
''' the address they read from the application settings.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Web.Services.WebServiceBindingAttribute(Name:="WsEmisionTimbradoPortBinding", [Namespace]:="http://cfdi.ws2.facturehoy.certus.com/")> _
Public MustInherit Class FactureHoyEmision
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

    Protected Sub New(ByVal url As String)
        MyBase.New
        Me.Url = url
    End Sub

    ''' <summary>
    ''' Stamps one sealed CFDI (its file bytes) under the given service; a rejection comes back
    ''' with isError set and the reason in message.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://cfdi.ws2.facturehoy.certus.com/", ResponseNamespace:="http://cfdi.ws2.facturehoy.certus.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
    Public Function EmitirTimbrar(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal usuario As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal contrasena As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal idServicio As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary")> ByVal xml() As Byte) As <System.Xml.Serialization.XmlElementAttribute("return", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> WsResponseBO
        Dim results() As Object = Me.Invoke("EmitirTimbrar", New Object() {usuario, contrasena, idServicio, xml})
        Return CType(results(0), WsResponseBO)
    End Function
End Class

''' <summary>The service's answer: isError and message, and on success the stamped CFDI's bytes.</summary>
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://cfdi.ws2.facturehoy.certus.com/")> _
Public Class WsResponseBO
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public isError As Boolean
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public message As String
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary")> _
    Public xml() As Byte
End Class

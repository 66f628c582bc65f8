// Client proxies of the web services the SDK calls, as "Add Web Reference" generates them
// (System.Web.Services SoapHttpClientProtocol, through ServicioSoap.cs), with only the operations the SDK calls.

namespace Dramerel.eFact.SDK.PAC.Ateb.Timbrado3 {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1099.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="wsTimbradoSoap", Namespace="http://tempuri.org/")]
    public partial class wsTimbrado : Dramerel.eFact.SDK.PAC.ServicioSoap {
        public AuthenticationHeader AuthenticationHeaderValue;
        public ResponseHeader ResponseHeaderValue;

        public wsTimbrado() {
            this.Url = "https://cfdi33.timbrado.com.mx/wsTimbrado.asmx";
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.Out)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GeneraTimbre", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public Response GeneraTimbre([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] CFDI) {
            object[] results = this.Invoke("GeneraTimbre", new object[] {CFDI});
            return ((Response)(results[0]));
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class Response {
        public string Timbre;
        public ResponseError Error;
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class ResponseError {
        public string Codigo;
        public string Descripcion;
        public VerificationError[] ErroresVerificacion;
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class VerificationError {
        public string Codigo;
        public string Descripcion;
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class AuthenticationHeader : System.Web.Services.Protocols.SoapHeader {
        public string UserName;
        public string Password;
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class ResponseHeader : System.Web.Services.Protocols.SoapHeader {
        public string trackId;
        public System.DateTime RequestDateTime;
        public string IPCaller;
        public string ClienteId;
        public int Estatus;
        public string ID;
        public string Detail;
        public string Ambiente;
    }
}

namespace Dramerel.eFact.SDK.PAC.Ateb.CFDIRecupera3 {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1099.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="wsTimbradoRecSoap", Namespace="http://tempuri.org/")]
    public partial class wsTimbradoRec : Dramerel.eFact.SDK.PAC.ServicioSoap {
        public AuthenticationHeader AuthenticationHeaderValue;
        public ResponseHeader ResponseHeaderValue;

        public wsTimbradoRec() {
            this.Url = "https://cfdi33.timbrado.com.mx/wsTimbradoRec.asmx";
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.Out)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GeneraTimbreRec", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public Response GeneraTimbreRec([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] CFDI) {
            object[] results = this.Invoke("GeneraTimbreRec", new object[] {CFDI});
            return ((Response)(results[0]));
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class Response {
        public string Timbre;
        public ResponseError Error;
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class ResponseError {
        public string Codigo;
        public string Descripcion;
        public VerificationError[] ErroresVerificacion;
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class VerificationError {
        public string Codigo;
        public string Descripcion;
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class AuthenticationHeader : System.Web.Services.Protocols.SoapHeader {
        public string UserName;
        public string Password;
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class ResponseHeader : System.Web.Services.Protocols.SoapHeader {
        public string trackId;
        public System.DateTime RequestDateTime;
        public string IPCaller;
        public string ClienteId;
        public int Estatus;
        public string ID;
        public string Detail;
        public string Ambiente;
    }
}

namespace Dramerel.eFact.SDK.PAC.Pruebas.CancelacionTimbrado {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1099.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="wsTimbradoSoap", Namespace="http://tempuri.org/")]
    public partial class CancelacionServices : Dramerel.eFact.SDK.PAC.ServicioSoap {
        public AuthenticationHeader AuthenticationHeaderValue;
        public TestConfigHeader TestConfigHeaderValue;
        public ResponseHeader ResponseHeaderValue;

        public CancelacionServices() {
            this.Url = "http://203.0.113.67:81/CancelacionTimbrado/wsTimbrado.asmx";
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapHeaderAttribute("TestConfigHeaderValue")]
        [System.Web.Services.Protocols.SoapHeaderAttribute("ResponseHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.Out)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GeneraTimbre", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public Response GeneraTimbre([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] CFDI) {
            object[] results = this.Invoke("GeneraTimbre", new object[] {CFDI});
            return ((Response)(results[0]));
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class Response {
        public string Timbre;
        public ResponseError Error;
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class ResponseError {
        public string Codigo;
        public string Descripcion;
        public VerificationError[] ErroresVerificacion;
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class VerificationError {
        public string Codigo;
        public string Descripcion;
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class AuthenticationHeader : System.Web.Services.Protocols.SoapHeader {
        public string UserName;
        public string Password;
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class ResponseHeader : System.Web.Services.Protocols.SoapHeader {
        public string trackId;
        public System.DateTime RequestDateTime;
        public string IPCaller;
        public string ClienteId;
        public int Estatus;
        public string ID;
        public string Detail;
        public string Ambiente;
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class TestConfigHeader : System.Web.Services.Protocols.SoapHeader {
        public bool TimbrarDuplicados;
    }
}

namespace Dramerel.eFact.SDK.PAC.Ateb.Cancelacion {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1099.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="CancelaServiceSoap", Namespace="http://tempuri.org/")]
    public partial class CancelaService : Dramerel.eFact.SDK.PAC.ServicioSoap {
        public AuthenticationHeader AuthenticationHeaderValue;

        public CancelaService() {
            this.Url = "https://cfdi.timbrado.com.mx/cancelacfdi/WS_Cancela.asmx";
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CancelaCFDIs", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string CancelaCFDIs([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] xmlCancelacion) {
            object[] results = this.Invoke("CancelaCFDIs", new object[] {xmlCancelacion});
            return ((string)(results[0]));
        }
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class AuthenticationHeader : System.Web.Services.Protocols.SoapHeader {
        public string UserName;
        public string Password;
    }
}

namespace Dramerel.eFact.SDK.PAC.Ateb.Pruebas.Cancelacion {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1099.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="CancelaServiceSoap", Namespace="http://tempuri.org/")]
    public partial class CancelaService : Dramerel.eFact.SDK.PAC.ServicioSoap {
        public AuthenticationHeader AuthenticationHeaderValue;

        public CancelaService() {
            this.Url = "https://test.timbrado.com.mx/cancelacfdi/WS_Cancela.asmx";
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CancelaCFDIs", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string CancelaCFDIs([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] xmlCancelacion) {
            object[] results = this.Invoke("CancelaCFDIs", new object[] {xmlCancelacion});
            return ((string)(results[0]));
        }
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class AuthenticationHeader : System.Web.Services.Protocols.SoapHeader {
        public string UserName;
        public string Password;
    }
}

namespace Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1099.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="CancelacionServicesSoap", Namespace="http://tempuri.org/")]
    public partial class CancelacionServices : Dramerel.eFact.SDK.PAC.ServicioSoap {
        public AuthenticationHeader AuthenticationHeaderValue;

        public CancelacionServices() {
            this.Url = "https://cfdi.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CancelaCFDIs", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public CancelacionServiceResponse CancelaCFDIs([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] xmlCancelacion) {
            object[] results = this.Invoke("CancelaCFDIs", new object[] {xmlCancelacion});
            return ((CancelacionServiceResponse)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ConsultaRelacionados", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public CancelacionServiceResponse ConsultaRelacionados([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] xmlPeticion) {
            object[] results = this.Invoke("ConsultaRelacionados", new object[] {xmlPeticion});
            return ((CancelacionServiceResponse)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PeticionesPendientes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public CancelacionServiceResponse PeticionesPendientes(string rfcReceptor) {
            object[] results = this.Invoke("PeticionesPendientes", new object[] {rfcReceptor});
            return ((CancelacionServiceResponse)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AceptacionRechazo", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public CancelacionServiceResponse AceptacionRechazo([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] xmlSolicitud) {
            object[] results = this.Invoke("AceptacionRechazo", new object[] {xmlSolicitud});
            return ((CancelacionServiceResponse)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ConsultaVigencia", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ConsultaVigenciaResp ConsultaVigencia(string rfcEmisor, string rfcReceptor, string total, string uuid) {
            object[] results = this.Invoke("ConsultaVigencia", new object[] {rfcEmisor, rfcReceptor, total, uuid});
            return ((ConsultaVigenciaResp)(results[0]));
        }
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class AuthenticationHeader : System.Web.Services.Protocols.SoapHeader {
        public string UserName;
        public string Password;
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class CancelacionServiceResponse {
        public string CodigoError;
        public string Mensaje;
        public string XmlAcuseSAT;
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class ConsultaVigenciaResp {
        public string CodigoError;
        public string Mensaje;
        public string CodigoEstatus;
        public string Estado;
        public string EsCancelable;
        public string EstatusCancelacion;
        public int intEstatus;
        public System.DateTime FechaConsulta;
    }
}

namespace Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1099.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="CancelacionServicesSoap", Namespace="http://tempuri.org/")]
    public partial class CancelacionServices : Dramerel.eFact.SDK.PAC.ServicioSoap {
        public AuthenticationHeader AuthenticationHeaderValue;

        public CancelacionServices() {
            this.Url = "http://203.0.113.67:81/CancelacionServicesNew/CancelacionServices.asmx";
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CancelaCFDIs", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public CancelacionServiceResponse CancelaCFDIs([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] xmlCancelacion) {
            object[] results = this.Invoke("CancelaCFDIs", new object[] {xmlCancelacion});
            return ((CancelacionServiceResponse)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ConsultaRelacionados", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public CancelacionServiceResponse ConsultaRelacionados([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] xmlPeticion) {
            object[] results = this.Invoke("ConsultaRelacionados", new object[] {xmlPeticion});
            return ((CancelacionServiceResponse)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PeticionesPendientes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public CancelacionServiceResponse PeticionesPendientes(string rfcReceptor) {
            object[] results = this.Invoke("PeticionesPendientes", new object[] {rfcReceptor});
            return ((CancelacionServiceResponse)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AceptacionRechazo", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public CancelacionServiceResponse AceptacionRechazo([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] xmlSolicitud) {
            object[] results = this.Invoke("AceptacionRechazo", new object[] {xmlSolicitud});
            return ((CancelacionServiceResponse)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ConsultaVigencia", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ConsultaVigenciaResp ConsultaVigencia(string rfcEmisor, string rfcReceptor, string total, string uuid) {
            object[] results = this.Invoke("ConsultaVigencia", new object[] {rfcEmisor, rfcReceptor, total, uuid});
            return ((ConsultaVigenciaResp)(results[0]));
        }
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class AuthenticationHeader : System.Web.Services.Protocols.SoapHeader {
        public string UserName;
        public string Password;
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class CancelacionServiceResponse {
        public string CodigoError;
        public string Mensaje;
        public string XmlAcuseSAT;
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class ConsultaVigenciaResp {
        public string CodigoError;
        public string Mensaje;
        public string CodigoEstatus;
        public string Estado;
        public string EsCancelable;
        public string EstatusCancelacion;
        public int intEstatus;
        public System.DateTime FechaConsulta;
    }
}

namespace Dramerel.eFact.SDK.PAC.Ateb.ValidaCFD {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1099.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="Service1Soap", Namespace="http://tempuri.org/")]
    public partial class Service1 : Dramerel.eFact.SDK.PAC.ServicioSoap {
        public AuthenticationSoapHeader AuthenticationSoapHeaderValue;

        public Service1() {
            this.Url = "http://red.cofidi.com.mx:8090/wsValidaCFD/wsValidaCFD.asmx";
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/validaCFD", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string validaCFD([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] xmlCFD) {
            object[] results = this.Invoke("validaCFD", new object[] {xmlCFD});
            return ((string)(results[0]));
        }
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class AuthenticationSoapHeader : System.Web.Services.Protocols.SoapHeader {
        public string User;
        public string Password;
    }
}

namespace Dramerel.eFact.SDK.PAC.Ateb.Pruebas.ValidaCFD {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1099.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="Service1Soap", Namespace="http://tempuri.org/")]
    public partial class Service1 : Dramerel.eFact.SDK.PAC.ServicioSoap {
        public AuthenticationSoapHeader AuthenticationSoapHeaderValue;

        public Service1() {
            this.Url = "http://203.0.113.75:8012/wsvalidacfd/wsValidaCFD.asmx";
        }

        [System.Web.Services.Protocols.SoapHeaderAttribute("AuthenticationSoapHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/validaCFD", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string validaCFD([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] xmlCFD) {
            object[] results = this.Invoke("validaCFD", new object[] {xmlCFD});
            return ((string)(results[0]));
        }
    }

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class AuthenticationSoapHeader : System.Web.Services.Protocols.SoapHeader {
        public string User;
        public string Password;
    }
}

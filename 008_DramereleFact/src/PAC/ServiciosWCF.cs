// Client proxies, as "Add Web Reference" generates them for a WCF service (basicHttpBinding), of SAT's
// ConsultaCFDIService and the SDK's licence/statistics service, with only the operations the SDK calls (base: ServicioSoap.cs).

namespace Dramerel.eFact.SDK.SAT.Pruebas.ConsultaCFDIService {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1099.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="BasicHttpBinding_IConsultaCFDIService", Namespace="http://tempuri.org/")]
    public partial class ConsultaCFDIService : Dramerel.eFact.SDK.PAC.ServicioSoap {
        public ConsultaCFDIService() {
            this.Url = "https://consultaqr.facturaelectronica.sat.gob.mx/ConsultaCFDIService.svc";
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IConsultaCFDIService/Consulta", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public Acuse Consulta([System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string expresionImpresa) {
            object[] results = this.Invoke("Consulta", new object[] {expresionImpresa});
            return ((Acuse)(results[0]));
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/Sat.Cfdi.Negocio.ConsultaCfdi.Servicio")]
    public partial class Acuse {
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] public string CodigoEstatus;
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] public string EsCancelable;
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] public string Estado;
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] public string EstatusCancelacion;
    }
}

namespace Dramerel.eFact.SDK.ServicioAdmonLicencia {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1099.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="BasicHttpBinding_IServiceCFDValidator", Namespace="http://tempuri.org/")]
    public partial class ServiceCFDValidator : Dramerel.eFact.SDK.PAC.ServicioSoap {
        public ServiceCFDValidator() {
            this.Url = "http://validador.empresa.example/ServiceCFDValidator.svc";
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IServiceCFDValidator/ValidarLicenciaCFDSolicitud", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public ValidarLicenciaCFDResultado ValidarLicenciaCFDSolicitud(int numTotal, [System.Xml.Serialization.XmlIgnoreAttribute()] bool numTotalSpecified, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string rfc, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string connectionString) {
            object[] results = this.Invoke("ValidarLicenciaCFDSolicitud", new object[] {numTotal, numTotalSpecified, rfc, connectionString});
            return ((ValidarLicenciaCFDResultado)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IServiceCFDValidator/ActualizaLicenciaValidacionSolicitud", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute(IsNullable=true)]
        public ActualizaLicenciaValidacionResultado ActualizaLicenciaValidacionSolicitud([System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string rfc, int validacionesARealizar, [System.Xml.Serialization.XmlIgnoreAttribute()] bool validacionesARealizarSpecified, bool esValidacion, [System.Xml.Serialization.XmlIgnoreAttribute()] bool esValidacionSpecified, int validacionesCorrectas, [System.Xml.Serialization.XmlIgnoreAttribute()] bool validacionesCorrectasSpecified, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string connectionString) {
            object[] results = this.Invoke("ActualizaLicenciaValidacionSolicitud", new object[] {rfc, validacionesARealizar, validacionesARealizarSpecified, esValidacion, esValidacionSpecified, validacionesCorrectas, validacionesCorrectasSpecified, connectionString});
            return ((ActualizaLicenciaValidacionResultado)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IServiceCFDValidator/InsertaRegistroValidacionSolicitud", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void InsertaRegistroValidacionSolicitud([System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string rfc, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string serie, int folio, [System.Xml.Serialization.XmlIgnoreAttribute()] bool folioSpecified, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string uuid, [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] string connectionString, out bool InsertaRegistroValidacionSolicitudResult, [System.Xml.Serialization.XmlIgnoreAttribute()] out bool InsertaRegistroValidacionSolicitudResultSpecified) {
            object[] results = this.Invoke("InsertaRegistroValidacionSolicitud", new object[] {rfc, serie, folio, folioSpecified, uuid, connectionString});
            InsertaRegistroValidacionSolicitudResult = ((bool)(results[0]));
            InsertaRegistroValidacionSolicitudResultSpecified = ((bool)(results[1]));
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/ServicioAdmonLicencia")]
    public partial class ValidarLicenciaCFDResultado {
        public int NumDisponibles;
        public int NumRealizadas;
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/ServicioAdmonLicencia")]
    public partial class ActualizaLicenciaValidacionResultado {
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true)] public string Mensaje;
    }
}

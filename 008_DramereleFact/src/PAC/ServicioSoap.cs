// Base of the SDK's SOAP clients (ServiciosPAC.cs, ServiciosWCF.cs). The calling program's appSettings key
// "Dramerel.eFact.ServiciosUrl" (e.g. http://127.0.0.1:8085) takes the place of scheme, host and port of every
// address a client calls, keeping its path; without the key each client calls its own address.

namespace Dramerel.eFact.SDK.PAC {
    public class ServicioSoap : System.Web.Services.Protocols.SoapHttpClientProtocol {
        static readonly string baseUrl = LeerBaseUrl();

        // The program's config file is read as XML: under Mono, once a SOAP client exists, ConfigurationManager
        // answers from the web configuration instead and no longer sees the program's appSettings.
        static string LeerBaseUrl() {
            string archivo = System.AppDomain.CurrentDomain.SetupInformation.ConfigurationFile;
            if (!System.IO.File.Exists(archivo)) return null;
            var config = new System.Xml.XmlDocument();
            config.Load(archivo);
            var nodo = config.SelectSingleNode("/configuration/appSettings/add[@key='Dramerel.eFact.ServiciosUrl']") as System.Xml.XmlElement;
            return nodo == null ? null : nodo.GetAttribute("value");
        }

        protected override System.Net.WebRequest GetWebRequest(System.Uri uri) {
            if (!string.IsNullOrEmpty(baseUrl)) uri = new System.Uri(new System.Uri(baseUrl), uri.PathAndQuery);
            return base.GetWebRequest(uri);
        }
    }
}

using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Xml.Xsl;
using System.Security.Cryptography;
using System.Security.Cryptography.Xml;
/*para crear el QR*/
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Xml.XPath;
using System.Web.Services;
using System.Net;
using System.Net.Mail;


namespace Dramerel.eFact.SDK4
{
    /// <summary>
    /// Esta clase es la encargada de firmar y timbrar los Comprobantes Fiscales Digitales por Internet (CFDI) en su versión 4.0.
    /// </summary>
    public class eFact
    {

        /// <summary>
        /// Determina si el componente se está ejecutando con fines de prueba o si es en producción.
        /// </summary>
        private static bool _testMode = false;
        public static bool TestMode
        {
            get { return _testMode; }
            set
            {
                _testMode = value;
            }
        }


        private static string _validaURL = string.Empty;
        public static string ValidaURL
        {
            get
            {
                return _validaURL;
            }
            set
            {
                _validaURL = value;
            }
        }

        /// <summary>
        /// Declaración del servidor de email por el cual se mandaran las estadisticas del componente.
        /// </summary>
        private static string _serverSMTP = "mail.empresa.example";
        public static string ServerMail
        {
            get { return _serverSMTP; }
            set
            {
                _serverSMTP = value;
            }
        }

        /// <summary>
        /// Declaración del puerto del servidor SMTP por el cual se mandaran las estadisticas del componente.
        /// </summary>
        private static int _puertoSMTP = 587;
        public static int PuertoSMTP
        {
            get
            {
                return _puertoSMTP;
            }
            set
            {
                _puertoSMTP = value;
            }
        }

        /// <summary>
        /// Declaración del correo electronico que será usado en la autenticación SMTP para PostVentas.
        /// </summary>
        private static string _userIdMail = "validador@empresa.example";
        public static string userIdMail
        {
            get { return _userIdMail; }
            set
            {
                _userIdMail = value;
            }
        }

        /// <summary>
        /// Declaración del correo electronico del emisor de las estadisticas, solo se usa para autenticación SMTP.
        /// </summary>
        private static string _mailFrom = "validador@empresa.example";
        public static string MailFrom
        {
            get { return _mailFrom; }
            set
            {
                _mailFrom = value;
            }
        }

        /// <summary>
        /// Declaración la contrase˝a del correo del Servicio PostVentas.
        /// </summary>
        private static string _passwordMail = Dramerel.eFact.SDK.Comun.Licencia.Encrypt("<SMTP_PASSWORD>");
        public static string PasswordMail
        {
            get { return _passwordMail; }
            set
            {
                _passwordMail = value;
            }
        }

        /// <summary>
        /// Declaración del correo electronico del destinatario.
        /// </summary>
        private static string _toMail = "estadisticas@empresa.example";
        public static string ToMail
        {
            get { return _toMail; }
            set
            {
                _toMail = value;
            }
        }

        /// <summary>
        /// Declaración del asunto del correo electrónico.
        /// </summary>
        private static string _subjectMail = "Estadisticas de Validación CFD";
        public static string SubjectMail
        {
            get { return _subjectMail; }
            set
            {
                _subjectMail = value;
            }
        }

        /// <summary>
        /// Declaración del cuerpo del mensaje del correo electrónico.
        /// </summary>
        private static string _bodyMail = string.Empty;
        public static string BodyMail
        {
            get { return _bodyMail; }
            set
            {
                _bodyMail = value;
            }
        }

        private static string _toMailGeneral;
        public static string ToMailGeneral
        {
            get { return _toMailGeneral; }
            set
            {
                _toMailGeneral = value;
            }
        }

        private static string _toMailValidos;
        public static string ToMailValidos
        {
            get { return _toMailValidos; }
            set
            {
                _toMailValidos = value;
            }
        }
        private static string _toMailInvalidos;
        public static string ToMailInvalidos
        {
            get { return _toMailInvalidos; }
            set
            {
                _toMailInvalidos = value;
            }
        }
        private static string _toMailExternos;
        public static string ToMailExternos
        {
            get { return _toMailExternos; }
            set
            {
                _toMailExternos = value;
            }
        }

        private static string _bodyMailGeneral;
        public static string BodyMailGeneral
        {
            get { return _bodyMailGeneral; }
            set
            {
                _bodyMailGeneral = value;
            }
        }
        private static string _bodyMailValidos;
        public static string BodyMailValidos
        {
            get { return _bodyMailValidos; }
            set
            {
                _bodyMailValidos = value;
            }
        }
        private static string _bodyMailInvalidos;
        public static string BodyMailInvalidos
        {
            get { return _bodyMailInvalidos; }
            set
            {
                _bodyMailInvalidos = value;
            }
        }
        private static string _bodyMailExternosValidos;
        public static string BodyMailExternosValidos
        {
            get { return _bodyMailExternosValidos; }
            set
            {
                _bodyMailExternosValidos = value;
            }
        }
        private static string _bodyMailExternosInvalidos;
        public static string BodyMailExternosInvalidos
        {
            get { return _bodyMailExternosInvalidos; }
            set
            {
                _bodyMailExternosInvalidos = value;
            }
        }

        private static string _subjectMailGeneral;
        public static string SubjectMailGeneral
        {
            get { return _subjectMailGeneral; }
            set
            {
                _subjectMailGeneral = value;
            }
        }
        private static string _subjectMailValidos;
        public static string SubjectMailValidos
        {
            get { return _subjectMailValidos; }
            set
            {
                _subjectMailValidos = value;
            }
        }
        private static string _subjectMailInvalidos;
        public static string SubjectMailInvalidos
        {
            get { return _subjectMailInvalidos; }
            set
            {
                _subjectMailInvalidos = value;
            }
        }
        private static string _subjectMailExternosValidos;
        public static string SubjectMailExternosValidos
        {
            get { return _subjectMailExternosValidos; }
            set
            {
                _subjectMailExternosValidos = value;
            }
        }
        private static string _subjectMailExternosInvalidos;
        public static string SubjectMailExternosInvalidos
        {
            get { return _subjectMailExternosInvalidos; }
            set
            {
                _subjectMailExternosInvalidos = value;
            }
        }
        
        private static int _PACTimeout = 100000;

        /// <summary>
        /// Obtiene la dirección y puerto que el cliente está utilizando para el Web Service DRAMEREL Validator
        /// </summary>
        private static string _URLAzureDRAMERELServiceValidator;
        public static string URLAzureDRAMERELServiceValidator
        {
            //Hardcoded URL to Dramerel Azure DRAMEREL Service Validator
            get
            {
                if (TestMode)
                {
                    _URLAzureDRAMERELServiceValidator = "http://localhost:1616/ServicioAdmonLicencia";
                    ConnectionString = Dramerel.eFact.SDK.Comun.Licencia.Encrypt("Data Source=VMSQL2008R2;Initial Catalog=dramerel_validador_cfd;Persist Security Info=True;User ID=<DB_USER>;Password=<DB_PASSWORD>;Application Name=ValidadorCFD;");
                }
                else
                {
                    _URLAzureDRAMERELServiceValidator = "http://validador.empresa.example/ServiceCFDValidator.svc";
                    ConnectionString = Dramerel.eFact.SDK.Comun.Licencia.Encrypt("Server=tcp:validador-db.example,1433;Database=dramerel_validador_cfd;User ID=<DB_USER>;Password=<DB_PASSWORD>;Trusted_Connection=False;Encrypt=True;");
                    
                }
                return _URLAzureDRAMERELServiceValidator;
            }
            set { }
        }
        //Hardcoded Connection String to Azure Service Validator
        private static string ConnectionString { get; set; }

        /// <summary>
        /// Obtiene la versión actual del SDK
        /// </summary>
        /// <returns>Versión actual del SDK</returns>
        public static string VersionSDK()
        {
            return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
        }

        /// <summary>
        /// Obtiene el Timeout en milisegundos usado contra el PAC. Por default es 100 segundos.
        /// </summary>
        public static int PACTimeout 
        { 
            get 
            { 
                return _PACTimeout; 
            } 
            set 
            { 
                _PACTimeout = value; 
            } 
        }

        #region " PROCEDIMIENTO FIRMAR COMPROBANTE "

        /// <summary>
        /// Firma electronicamente un Comprobante por medio de su llave privada, de acuerdo al Anexo 20 de SAT de la Reforma Fiscal 2011.
        /// </summary>
        /// <param name="licencia">Licencia es prporcionada por DRAMEREL para la facturación.</param>
        /// <param name="certificado">Certificado de Sello Digital.</param>
        /// <param name="comprobante">Comprobante en XML.</param>
        /// <returns>Regresa la estructura del XML del Comprobante firmado con Sello Digital.</returns>
        public static Dramerel.eFact.SDK4.CFDI.Comprobante FirmarComprobante(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificado, Dramerel.eFact.SDK4.CFDI.Comprobante comprobante)
        {
            #region "Validar Licencia"
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }
            #endregion

            return FirmarComprobante(certificado, comprobante);
        }

        internal static Dramerel.eFact.SDK4.CFDI.Comprobante FirmarComprobante(Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificado, Dramerel.eFact.SDK4.CFDI.Comprobante comprobante)
        {
            #region "Firmar Comprobante"

            //Se crea un clon del objeto para operar en comprobante para no mover el objeto recibido
            Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteParaFirmar = comprobante.Clone();

            //Agregamos el No. de Certificado
            comprobanteParaFirmar.NoCertificado = certificado.NumeroSerie;
            //Agregamos el Certificado
            comprobanteParaFirmar.Certificado = certificado.DataA;
            if (comprobanteParaFirmar.TipoDeComprobante.Trim().Equals("T") ||
                comprobanteParaFirmar.TipoDeComprobante.Trim().Equals("P") || 
                comprobanteParaFirmar.TipoDeComprobante.Trim().Equals("N"))
            {
                //Validaciones para impuestos con null o vacío
                if (comprobanteParaFirmar.Impuestos != null)
                {
                    if (comprobanteParaFirmar.Impuestos.Retenciones == null && comprobanteParaFirmar.Impuestos.Traslados == null) comprobanteParaFirmar.Impuestos = null;
                    else if (comprobanteParaFirmar.Impuestos.Retenciones != null && comprobanteParaFirmar.Impuestos.Traslados != null &&
                        comprobanteParaFirmar.Impuestos.Retenciones.Count == 0 && comprobanteParaFirmar.Impuestos.Traslados.Count == 0) comprobanteParaFirmar.Impuestos = null;
                }
            }
            else{
                if (comprobanteParaFirmar.Impuestos.Retenciones != null) if (comprobanteParaFirmar.Impuestos.Retenciones.Count == 0) comprobanteParaFirmar.Impuestos.Retenciones = null;
                if (comprobanteParaFirmar.Impuestos.Traslados != null) if (comprobanteParaFirmar.Impuestos.Traslados.Count == 0) comprobanteParaFirmar.Impuestos.Traslados = null;
            }
            //Realizamos el proceso de generar la cadena original
            string cadenaOriginal = string.Empty;
            try
            {
                cadenaOriginal = GenerarCadenaOriginal(comprobanteParaFirmar);
            }
            catch
            {
                //Hay error en GenerarCadenaOriginal - El Xml del comprobante no es válido
                throw;
            }

            //Ya firmado el comprobante y tenemos la cadena original, se lo asignamos al comprobante sin añadirlo como complemento
            comprobanteParaFirmar.Sello = GeneraSelloSHA2(cadenaOriginal, certificado.DataB);
            #endregion

            //Regresamos el comprobante firmado
            return comprobanteParaFirmar;
        }

        #endregion
        #region " PROCEDIMIENTO TIMBRAR COPODROBANTE"

        /// <summary>
        /// Valida y Sella un comprobante ya firmado, para que ya pueda ser entregado al cliente de forma fisica o electronica.
        /// El componente recibe el Comprobante firmado y lo envia a timbrar con el servicio PAC Timbrado de Ateb, a su vez
        /// utiliza la licencia para realizar la validación de la transacción.
        /// Este método acepta datos del proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="comprobanteFirmado">Comprobante ya firmado.</param>
        /// <param name="UrlProxy">Url del servidor de proxy. Si no hay dejar en null.</param>
        /// <param name="PortProxy">Puerto del servidor de proxy. Si no hay dejar en cero.</param>
        /// <param name="userProxy">Nombre de usuario de autenticación del server proxy. Si no hay dejar en null</param>
        /// <param name="pwdProxy">Contraseña de autenticación del servidor proxy. Si no hay dejar en null</param>
        /// <returns>Regresa la estructura Comprobante Firmado y Sellado en Carpeta Fiscal Ateb.</returns>
        public static Dramerel.eFact.SDK4.CFDI.Comprobante TimbrarComprobante(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteFirmado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return TimbrarComprobante(licencia, comprobanteFirmado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Valida y Sella un comprobante ya firmado, para que ya pueda ser entregado al cliente de forma fisica o electronica.
        /// El componente recibe el Comprobante firmado y lo envia a timbrar con el servicio PAC Timbrado de Ateb, a su vez
        /// utiliza la licencia para realizar la validación de la transacción.
        /// Este método acepta datos de un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="comprobanteFirmado">Comprobante ya firmado.</param>
        /// <param name="myProxy">Proxy de red. En null en caso de no necesitarlo.</param>
        /// <returns>Regresa la estructura Comprobante Firmado y Sellado en Carpeta Fiscal Ateb.</returns>
        public static Dramerel.eFact.SDK4.CFDI.Comprobante TimbrarComprobante(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteFirmado, WebProxy myProxy = null)
        {
            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }
            return TimbrarComprobanteServicio(licencia, comprobanteFirmado, myProxy);
        }

        internal static Dramerel.eFact.SDK4.CFDI.Comprobante TimbrarComprobanteServicio(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteFirmado, WebProxy myProxy)
        {
            #endregion

            #region "Timbrar CFD"
            Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteParaTimbrar = comprobanteFirmado.Clone();
            try
            {
                Dramerel.eFact.SDK.PAC.Ateb.Timbrado3.Response respuestaTimbrado3;
                Dramerel.eFact.SDK.PAC.Ateb.Timbrado3.ResponseHeader headersTimbrado3;

                Dramerel.eFact.SDK.PAC.Ateb.Timbrado3.wsTimbrado timbrado3 = new Dramerel.eFact.SDK.PAC.Ateb.Timbrado3.wsTimbrado();
                timbrado3.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.Timbrado3.AuthenticationHeader();
                timbrado3.Proxy = myProxy;
                timbrado3.Timeout = _PACTimeout;
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Ssl3 | SecurityProtocolType.Tls | SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;
                if (ValidTestRFC(licencia.RFC) || TestMode)
                {
                    timbrado3.Url = "https://develop.timbrado.com.mx/wsTimbrado.asmx";
                    timbrado3.AuthenticationHeaderValue.UserName = "<PAC_TEST_USER>";
                    timbrado3.AuthenticationHeaderValue.Password = "<PAC_TEST_PASSWORD>";
                    var xmlCFDI = System.Text.Encoding.UTF8.GetBytes(comprobanteFirmado.Serialize(false));
                    respuestaTimbrado3 = timbrado3.GeneraTimbre(xmlCFDI);
                    headersTimbrado3 = timbrado3.ResponseHeaderValue;
                }
                else
                {
                    timbrado3.Url = "https://cfdi33.timbrado.com.mx/wsTimbrado.asmx";
                    timbrado3.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    timbrado3.AuthenticationHeaderValue.Password = licencia.PACContraseña;
                    var xmlCFDI = System.Text.Encoding.UTF8.GetBytes(comprobanteFirmado.Serialize(false));
                    respuestaTimbrado3 = timbrado3.GeneraTimbre(xmlCFDI);
                    headersTimbrado3 = timbrado3.ResponseHeaderValue;
                }

                if (headersTimbrado3 == null)
                {
                    var strError = string.Empty;
                    if (respuestaTimbrado3 == null || respuestaTimbrado3.Error == null)
                        strError = string.Format("Servicio Timbrado ATEB. PACHeaders=NULL; PACServiceResult=NULL");
                    else strError = string.Format("Servicio Timbrado ATEB. PACHeaders=NULL; PACServiceResult={0}; PACServiceResultTimbre={1}", DigestResponseErrorPAC(respuestaTimbrado3.Error), respuestaTimbrado3.Timbre);
                    throw new Exception(strError);
                }

                if (headersTimbrado3.Estatus.Equals(1))
                {
                    XmlDocument xmlPAC = new XmlDocument();
                    xmlPAC.LoadXml(respuestaTimbrado3.Timbre);
                    if (comprobanteParaTimbrar.Complemento == null) comprobanteParaTimbrar.Complemento = new SDK4.CFDI.ComprobanteComplemento();
                    comprobanteParaTimbrar.Complemento.Any.Add(xmlPAC.DocumentElement);
                }
                else
                {
                    if (respuestaTimbrado3 == null || respuestaTimbrado3.Error == null)
                        throw new Exception(string.Format("Servicio Timbrado ATEB. PACHeaders:{0}; PACServiceError:NULL", DigestHeaderResponsePAC(headersTimbrado3)));
                    else
                        throw new Exception(string.Format("Servicio Timbrado ATEB. PACHeaders:{0}; PACServiceError:{1}", DigestHeaderResponsePAC(headersTimbrado3), DigestResponseErrorPAC(respuestaTimbrado3.Error)));
                }
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception("SDK " + VersionSDK() + " Error al generar timbre. EX:" + ex.Message, ex);
                else throw new Exception("SDK " + VersionSDK() + " Error al generar timbre. INNEREX:" + ex.InnerException.Message, ex.InnerException);
            }

            #endregion
            return comprobanteParaTimbrar;
        }

        /// <summary>
        /// Regresa si es un RFC de prueba
        /// </summary>
        /// <param name="customerRFC">Cliente RFC</param>
        /// <returns>Booleano</returns>
        public static bool ValidTestRFC(string customerRFC)
        {
            //Validación para realizar pruebas.
            var testRFCs = new List<string>() { 
                "CACX7605101P8", "CAÑF770131PA3", "FUNK671228PH6", "IAÑL750210963", 
                "JUFA7608212V6", "KAHO641101B39", "KICR630120NX3", "LIÑI920228KS8", 
                "MISC491214B86", "RAQÑ7701212M3", "WATM640917J45", "WERX631016S30", 
                "XAMA620210DQ5", "XIQB891116QE4", "XOJI740919U48",
                "EKU9003173C9", "EWE1709045U0", "H&E951128469", "HAÑ930228SM9", "IIA040805DZ4", 
                "IVD920810GU2", "IXS7607092R5", "JES900109Q90", "KIJ0906199R1", "L&O950913MSA", "OÑO120726RX3", 
                "S&S051221SE2", "URE180429TM6", "XIA190128J61", "ZUÑ920208KL4"
            };
            foreach (var testRFC in testRFCs)
            {
                if (customerRFC.Replace("-", "").Equals(testRFC, StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Regresa el texto de los header recibidos por el PAC.
        /// </summary>
        /// <param name="_resHeader">Estructura de Headers.</param>
        /// <returns></returns>
        private static string DigestHeaderResponsePAC(Dramerel.eFact.SDK.PAC.Ateb.Timbrado3.ResponseHeader _resHeader)
        {
            var str = " trackId:{0}" + Environment.NewLine +
                      " RequestDateTime:{1}" + Environment.NewLine +
                      " IPCaller:{2}" + Environment.NewLine +
                      " ClienteId:{3}" + Environment.NewLine +
                      " Estatus:{4}" + Environment.NewLine +
                      " ID:{5}" + Environment.NewLine +
                      " Detail:{6}" + Environment.NewLine +
                      " Ambiente:{7}";
            return string.Format(str, _resHeader.trackId, _resHeader.RequestDateTime, _resHeader.IPCaller, _resHeader.ClienteId, _resHeader.Estatus, _resHeader.ID, _resHeader.Detail, _resHeader.Ambiente);
        }

        /// <summary>
        /// Regresa el texto del error recibido por el PAC.
        /// </summary>
        /// <param name="_resError">Estructura de Errores.</param>
        /// <returns></returns>
        private static string DigestResponseErrorPAC(Dramerel.eFact.SDK.PAC.Ateb.Timbrado3.ResponseError _resError)
        {
            string arrayErroresVerificacion = string.Empty;
            if (_resError.ErroresVerificacion != null)
            {

                foreach (var error in _resError.ErroresVerificacion)
                {
                    arrayErroresVerificacion = arrayErroresVerificacion + string.Format(Environment.NewLine + " Codigo={0} Descripcion={1}", error.Codigo, error.Descripcion);
                }
                return string.Format(" Codigo={0} Descripcion={1}" + Environment.NewLine +
                                     " ErroresVerificacion={2}", _resError.Codigo, _resError.Descripcion, arrayErroresVerificacion);

            }
            else
            {
                return string.Format(" Codigo={0} Descripcion={1}", _resError.Codigo, _resError.Descripcion);
            }
        }

        #endregion  
        #region " PROCEDIMIENTO RECOVERY"
        /// <summary>
        /// Valida y Recupera un comprobante ya con timbre para que ya pueda ser entregado al cliente de forma fisica o electronica.
        /// El componente recibe el Comprobante firmado y lo envia a validar con el servicio PAC Recupera de Ateb, a su vez
        /// utiliza la licencia para realizar la validación de la transacción.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="comprobanteFirmado">Comprobante ya firmado con timbre.</param>
        /// <param name="UrlProxy">Url del servidor de proxy. Si no hay dejar en null.</param>
        /// <param name="PortProxy">Puerto del servidor de proxy. Si no hay dejar en cero.</param>
        /// <param name="userProxy">Nombre de usuario de autenticación del server proxy. Si no hay dejar en null</param>
        /// <param name="pwdProxy">Contraseña de autenticación del servidor proxy. Si no hay dejar en null</param>
        /// <returns>Regresa la estructura Comprobante Firmado y Sellado en Carpeta Fiscal Ateb.</returns>
        public static Dramerel.eFact.SDK4.CFDI.Comprobante CFDIRecoveryComprobante(Dramerel.eFact.SDK.Comun.Licencia licencia,
            Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteFirmado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return CFDIRecoveryComprobante(licencia, comprobanteFirmado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Valida y Recupera un comprobante ya con timbre para que ya pueda ser entregado al cliente de forma fisica o electronica.
        /// El componente recibe el Comprobante firmado y lo envia a validar con el servicio PAC Recupera de Ateb, a su vez
        /// utiliza la licencia para realizar la validación de la transacción.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="comprobanteFirmado">Comprobante ya firmado con timbre.</param>
        /// <param name="myProxy">Proxy de red en caso de no necesitarlo dejar null.</param>
        /// <returns>Regresa la estructura Comprobante Firmado y Sellado en Carpeta Fiscal Ateb.</returns>
        public static Dramerel.eFact.SDK4.CFDI.Comprobante CFDIRecoveryComprobante(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteFirmado, WebProxy myProxy = null)
        {
            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }
            return CFDIRecoveryComprobanteServicio(licencia, comprobanteFirmado, myProxy);
        }

        internal static Dramerel.eFact.SDK4.CFDI.Comprobante CFDIRecoveryComprobanteServicio(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteFirmado, WebProxy myProxy)
        {
            #endregion

            #region "Timbrar CFD"
            Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteParaTimbrar = comprobanteFirmado.Clone();
            try
            {
                Dramerel.eFact.SDK.PAC.Ateb.CFDIRecupera3.Response respuestaRecuperacion3;
                Dramerel.eFact.SDK.PAC.Ateb.CFDIRecupera3.ResponseHeader headersRecuperacion3;

                Dramerel.eFact.SDK.PAC.Ateb.CFDIRecupera3.wsTimbradoRec Recuperar33 = new Dramerel.eFact.SDK.PAC.Ateb.CFDIRecupera3.wsTimbradoRec();
                Recuperar33.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.CFDIRecupera3.AuthenticationHeader();
                Recuperar33.Proxy = myProxy;
                Recuperar33.Timeout = _PACTimeout;
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Ssl3 | SecurityProtocolType.Tls | SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;
                if (ValidTestRFC(licencia.RFC) || TestMode)
                {
                    Recuperar33.Url = "https://develop.timbrado.com.mx/wsTimbradoRec.asmx";
                    Recuperar33.AuthenticationHeaderValue.UserName = "<PAC_TEST_USER>";
                    Recuperar33.AuthenticationHeaderValue.Password = "<PAC_TEST_PASSWORD>";
                    var xmlCFDI = System.Text.Encoding.UTF8.GetBytes(comprobanteFirmado.Serialize(false));
                    respuestaRecuperacion3 = Recuperar33.GeneraTimbreRec(xmlCFDI);
                    headersRecuperacion3 = Recuperar33.ResponseHeaderValue;
                }
                else
                {
                    Recuperar33.Url = "https://cfdi33.timbrado.com.mx/wsTimbradoRec.asmx";
                    Recuperar33.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    Recuperar33.AuthenticationHeaderValue.Password = licencia.PACContraseña;
                    var xmlCFDI = System.Text.Encoding.UTF8.GetBytes(comprobanteFirmado.Serialize(false));
                    respuestaRecuperacion3 = Recuperar33.GeneraTimbreRec(xmlCFDI);
                    headersRecuperacion3 = Recuperar33.ResponseHeaderValue;
                }

                if (headersRecuperacion3 == null)
                {
                    var strError = string.Empty;
                    if (respuestaRecuperacion3 == null || respuestaRecuperacion3.Error == null)
                        strError = string.Format("Servicio Recuperacion ATEB. PACHeaders=NULL; PACServiceResult=NULL");
                    else strError = string.Format("Servicio Recuperacion ATEB. PACHeaders=NULL; PACServiceResult={0}; PACServiceResultTimbre={1}", DigestResponseErrorPACCFDIRecovery(respuestaRecuperacion3.Error), respuestaRecuperacion3.Timbre);
                    throw new Exception(strError);
                }

                if (headersRecuperacion3.Estatus.Equals(1))
                {
                    XmlDocument xmlPAC = new XmlDocument();
                    xmlPAC.LoadXml(respuestaRecuperacion3.Timbre);
                    if (comprobanteParaTimbrar.Complemento == null) comprobanteParaTimbrar.Complemento = new SDK4.CFDI.ComprobanteComplemento();
                    comprobanteParaTimbrar.Complemento.Any.Add(xmlPAC.DocumentElement);
                }
                else
                {
                    if (respuestaRecuperacion3 == null || respuestaRecuperacion3.Error == null)
                        throw new Exception(string.Format("Servicio Recuperacion ATEB. PACHeaders:{0}; PACServiceError:NULL", DigestHeaderResponsePACCFDIRecovery(headersRecuperacion3)));
                    else
                        throw new Exception(string.Format("Servicio Recuperacion ATEB. PACHeaders:{0}; PACServiceError:{1}", DigestHeaderResponsePACCFDIRecovery(headersRecuperacion3), DigestResponseErrorPACCFDIRecovery(respuestaRecuperacion3.Error)));
                }

            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception("SDK " + VersionSDK() + " Error en recuperacion timbre. Ex:" + ex.Message, ex);
                else throw new Exception("SDK " + VersionSDK() + " Error en recuperacion timbre. INNER:" + ex.InnerException.Message, ex.InnerException);
            }

            #endregion
            return comprobanteParaTimbrar;
        }

        /// <summary>
        /// Regresa el texto de los header recibidos por el PAC.
        /// </summary>
        /// <param name="_resHeader">Estructura de Headers.</param>
        /// <returns></returns>
        private static string DigestHeaderResponsePACCFDIRecovery(Dramerel.eFact.SDK.PAC.Ateb.CFDIRecupera3.ResponseHeader _resHeader)
        {
            var str = " trackId:{0}" + Environment.NewLine +
                      " RequestDateTime:{1}" + Environment.NewLine +
                      " IPCaller:{2}" + Environment.NewLine +
                      " ClienteId:{3}" + Environment.NewLine +
                      " Estatus:{4}" + Environment.NewLine +
                      " ID:{5}" + Environment.NewLine +
                      " Detail:{6}" + Environment.NewLine +
                      " Ambiente:{7}";
            return string.Format(str, _resHeader.trackId, _resHeader.RequestDateTime, _resHeader.IPCaller, _resHeader.ClienteId, _resHeader.Estatus, _resHeader.ID, _resHeader.Detail, _resHeader.Ambiente);
        }

        /// <summary>
        /// Regresa el texto del error recibido por el PAC.
        /// </summary>
        /// <param name="_resError">Estructura de Errores.</param>
        /// <returns></returns>
        private static string DigestResponseErrorPACCFDIRecovery(Dramerel.eFact.SDK.PAC.Ateb.CFDIRecupera3.ResponseError _resError)
        {
            string arrayErroresVerificacion = string.Empty;
            if (_resError.ErroresVerificacion != null)
            {

                foreach (var error in _resError.ErroresVerificacion)
                {
                    arrayErroresVerificacion = arrayErroresVerificacion + string.Format(Environment.NewLine + " Codigo={0} Descripcion={1}", error.Codigo, error.Descripcion);
                }
                return string.Format(" Codigo={0} Descripcion={1}" + Environment.NewLine +
                                     " ErroresVerificacion={2}", _resError.Codigo, _resError.Descripcion, arrayErroresVerificacion);

            }
            else
            {
                return string.Format(" Codigo={0} Descripcion={1}", _resError.Codigo, _resError.Descripcion);
            }
        }

        #endregion
        #region " PROCEDIMIENTO CANCELAR COMPROBANTE "

        /// <summary>
        /// Esta función cancela el CFD si ha sido timbrado previamente.
        /// Este método acepta datos del proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="certificado">certificado de Sello Digital del emisor.</param>
        /// <param name="comprobanteTimbrado">Comprobante previamete timbrado.</param>
        /// <param name="UrlProxy">Url del servidor de proxy. Si no hay dejar en null.</param>
        /// <param name="PortProxy">Puerto del servidor de proxy. Si no hay dejar en cero.</param>
        /// <param name="userProxy">Nombre de usuario de autenticación del server proxy. Si no hay dejar en null</param>
        /// <param name="pwdProxy">Contraseña de autenticación del servidor proxy. Si no hay dejar en null</param>
        /// <param name="folioSustitucion">Si el Motivo es 01 se debe indicar el folio o UUID que lo Sustituye.</param>
        /// <param name="motivo">Motivo de la Cancelación, ver Tabla de valores para el campo Motivo en Catálogos del Anexo 20 del SAT</param>
        /// <returns>Regresa Res.exitoso de la cancelación.</returns>
        public static string CancelarComprobante(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificado,
            Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy, string folioSustitucion, string motivo)
        {
            return CancelarComprobante(licencia, certificado, comprobanteTimbrado, folioSustitucion, motivo, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Esta función cancela el CFD si ha sido timbrado previamente.
        /// Este método acepta datos de un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="certificado">certificado de Sello Digital del emisor.</param>
        /// <param name="comprobanteTimbrado">Comprobante previamete timbrado.</param>
        /// <param name="myProxy">Proxy de red. En null en caso de no necesitarlo.</param>
        /// <param name="folioSustitucion">Si el Motivo es 01 se debe indicar el folio o UUID que lo Sustituye.</param>
        /// <param name="motivo">Motivo de la Cancelación, ver Tabla de valores para el campo Motivo en Catálogos del Anexo 20 del SAT</param>
        /// <returns>Regresa Res.exitoso de la cancelación.</returns>
        public static string CancelarComprobante(
                                                    Dramerel.eFact.SDK.Comun.Licencia licencia, 
                                                    Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificado,
                                                    Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, 
                                                    string folioSustitucion, 
                                                    string motivo, 
                                                    WebProxy myProxy = null)
        {
            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }
            return CancelarComprobanteServicio(licencia, certificado, comprobanteTimbrado, folioSustitucion, motivo, myProxy);
        }

        internal static string CancelarComprobanteServicio(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificado, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, string folioSustitucion, string motivo, WebProxy myProxy)
        {

            //Cancelar PAC
            //Asignar campos necesarios para el PAC
            string strRespuestaCancelacion = string.Empty;
            string RFCEmisor = comprobanteTimbrado.Emisor.Rfc;


            //Test
            if (ValidTestRFC(licencia.RFC)) { TestMode = true; }

            #endregion

            try
            {
                if (string.IsNullOrEmpty(motivo))
                {
                    throw new Exception("El Motivo debe ser obligatorio.");
                }

                //Si el motivo es 01, entonces el folio de sustitucion es obligatorio
                if (!string.IsNullOrEmpty(motivo) && motivo.Equals("01") && string.IsNullOrEmpty(folioSustitucion))
                {
                    throw new Exception("Para Motivo 01, el Folio de Sustitucion es Obligatorio.");
                }

                //Deserializar el objeto para obtener el folio fiscal o UUID
                SDK4.CFDI.TimbreFiscalDigital timbre = SDK4.CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);

                //Si el folio fiscal y el folio de sustitución son iguales, ocasiona un error del SAT, por lo cual mandamos excepción antes
                //y detenemos el proceso de cancelación
                if (!string.IsNullOrEmpty(folioSustitucion) && timbre.UUID.TrimEnd() == folioSustitucion.TrimEnd())
                {
                    throw new Exception("El UUID: " + timbre.UUID + " debe ser diferente al Folio de Sustitucion: " + folioSustitucion);
                }

                //Construir la cancelación
                XmlDocument xmlXMLParaSolicitudCancelacion = new XmlDocument();
                XmlDeclaration xmldecl = xmlXMLParaSolicitudCancelacion.CreateXmlDeclaration("1.0", "utf-8", null);
                XmlElement xmlCancelacion = xmlXMLParaSolicitudCancelacion.CreateElement("", "Cancelacion", "http://cancelacfd.sat.gob.mx");
                xmlXMLParaSolicitudCancelacion.InsertBefore(xmldecl, xmlXMLParaSolicitudCancelacion.DocumentElement);

                //Standard XML, XSD y XSI
                XmlAttribute xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("xmlns", "xsd", "http://www.w3.org/2000/xmlns/");
                xmlAtt1.InnerText = "http://www.w3.org/2001/XMLSchema";
                xmlCancelacion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("xmlns", "xsi", "http://www.w3.org/2000/xmlns/");
                xmlAtt1.InnerText = "http://www.w3.org/2001/XMLSchema-instance";
                xmlCancelacion.Attributes.Append(xmlAtt1);

                //Propiedades del nodo principal
                xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("RfcEmisor");
                xmlAtt1.Value = RFCEmisor;
                xmlCancelacion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("Fecha");
                xmlAtt1.Value = DateTime.Now.ToString("s");
                xmlCancelacion.Attributes.Append(xmlAtt1);

                XmlElement xmlFolios = xmlXMLParaSolicitudCancelacion.CreateElement("Folios", "http://cancelacfd.sat.gob.mx");

                XmlElement xmlFolio = xmlXMLParaSolicitudCancelacion.CreateElement("Folio", "http://cancelacfd.sat.gob.mx");

                //Si aplica, si el motivo es 01, se agrega el campo FolioSustitucion
                if (!string.IsNullOrEmpty(folioSustitucion))
                {
                    xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("FolioSustitucion");
                    xmlAtt1.InnerText = folioSustitucion;
                    xmlFolio.Attributes.Append(xmlAtt1);
                }

                xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("Motivo");
                xmlAtt1.InnerText = motivo;
                xmlFolio.Attributes.Append(xmlAtt1);


                xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("UUID");
                xmlAtt1.InnerText = timbre.UUID;
                xmlFolio.Attributes.Append(xmlAtt1);

                xmlFolios.AppendChild(xmlFolio);
                xmlCancelacion.AppendChild(xmlFolios);
                xmlXMLParaSolicitudCancelacion.AppendChild(xmlCancelacion);


                //FIRMAR SOLICITUD CANCELACION

                string keyAsmString = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificado.DataB);
                RSA keyAsm = RSA.Create();

                keyAsm.FromXmlString(keyAsmString);

                //And, create the signed xml
                SignedXml signedXMLCancelacion = new SignedXml(xmlXMLParaSolicitudCancelacion);
                signedXMLCancelacion.SigningKey = keyAsm;

                Reference reference = new Reference();

                reference.Uri = "";

                XmlDsigEnvelopedSignatureTransform signTransform = new XmlDsigEnvelopedSignatureTransform();
                reference.AddTransform(signTransform);
                signedXMLCancelacion.AddReference(reference);

                byte[] certByteCancelacion = Convert.FromBase64String(certificado.DataA);
                var x509CertCancelacion = new System.Security.Cryptography.X509Certificates.X509Certificate(certByteCancelacion);

                KeyInfo keyInfoCancelacion = new KeyInfo();
                KeyInfoX509Data keyInfoDataCancelacion = new KeyInfoX509Data();
                keyInfoDataCancelacion.AddCertificate(x509CertCancelacion);
                keyInfoDataCancelacion.AddIssuerSerial(x509CertCancelacion.Issuer, x509CertCancelacion.GetSerialNumberString());
                keyInfoCancelacion.AddClause(keyInfoDataCancelacion);

                signedXMLCancelacion.KeyInfo = keyInfoCancelacion;
                signedXMLCancelacion.ComputeSignature();

                XmlElement xmlSig = signedXMLCancelacion.GetXml();
                xmlXMLParaSolicitudCancelacion.DocumentElement.AppendChild(xmlXMLParaSolicitudCancelacion.ImportNode(xmlSig, true));

                string xmlCancelacionString = xmlXMLParaSolicitudCancelacion.OuterXml;

                //FIN DE FIRMAR SOLICITUD CANCELACION


                var strRespuestaCancelacionPAC = string.Empty;
                //Servicios PAC PROD ATEB 
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;


                //Servicio PAC PRUEBAS ATEB
                if (TestMode)
                {
                    var cancelarCFDs = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.Cancelacion.CancelaService();
                    cancelarCFDs.Url = "https://test.timbrado.com.mx/cancelacfdi/WS_Cancela.asmx";
                    cancelarCFDs.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.Cancelacion.AuthenticationHeader();
                    cancelarCFDs.AuthenticationHeaderValue.UserName = "0000000001";
                    cancelarCFDs.AuthenticationHeaderValue.Password = "pwd";
                    cancelarCFDs.Timeout = -1;
                    cancelarCFDs.Proxy = myProxy;
                    var xmlXMLParaCancelacion = System.Text.Encoding.UTF8.GetBytes(xmlCancelacionString);
                    strRespuestaCancelacionPAC = cancelarCFDs.CancelaCFDIs(xmlXMLParaCancelacion);
                }
                //Servicio PAC PRODUCCIÓN ATEB
                else
                {
                    var cancelarCFDs = new Dramerel.eFact.SDK.PAC.Ateb.Cancelacion.CancelaService();
                    cancelarCFDs.Url = "https://cfdi.timbrado.com.mx/cancelacfdi/WS_Cancela.asmx";
                    cancelarCFDs.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.Cancelacion.AuthenticationHeader();
                    cancelarCFDs.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    cancelarCFDs.AuthenticationHeaderValue.Password = licencia.PACContraseña;
                    cancelarCFDs.Timeout = -1;
                    cancelarCFDs.Proxy = myProxy;
                    var xmlXMLParaCancelacion = System.Text.Encoding.UTF8.GetBytes(xmlCancelacionString);
                    strRespuestaCancelacionPAC = cancelarCFDs.CancelaCFDIs(xmlXMLParaCancelacion);
                }

                //Construimos el acuse de cancelacion
                strRespuestaCancelacion = strRespuestaCancelacionPAC;
                string codigo = strRespuestaCancelacionPAC.Substring(strRespuestaCancelacionPAC.IndexOf("<EstatusUUID>") + 13, 3);

                switch (codigo)
                {
                    case "201":
                        break;
                    case "202":
                        strRespuestaCancelacion = "Error 202 al cancelar comprobante. PAC: UUID Previamente Cancelado.\n" + strRespuestaCancelacionPAC;
                        break;
                    case "203":
                        strRespuestaCancelacion = "Error 203 al cancelar comprobante. PAC: UUID No corresponde al Emisor.\n" + strRespuestaCancelacionPAC;
                        break;
                    case "204":
                        strRespuestaCancelacion = "Error 204 al cancelar comprobante. PAC: UUID No aplicable para cancelación.\n" + strRespuestaCancelacionPAC;
                        break;
                    case "205":
                        strRespuestaCancelacion = "Error 205 al cancelar comprobante. PAC: UUID No existe.\n" + strRespuestaCancelacionPAC;
                        break;
                    case "206":
                        strRespuestaCancelacion = "Error 206 al cancelar comprobante. PAC: UUID no corresponde a un CFDI del Sector Primario.\n" + strRespuestaCancelacionPAC;
                        break;
                    default:
                        var error = string.Empty;
                        if (strRespuestaCancelacionPAC.Contains("CodEstatus=\""))
                        {
                            codigo = strRespuestaCancelacionPAC.Substring(strRespuestaCancelacionPAC.IndexOf("CodEstatus=\"") + 12, 3);
                            switch (codigo)
                            {
                                case "301":
                                    error = "XML mal formado - Codigo 301";
                                    break;
                                case "302":
                                    error = "Sello mal formado o inválido - Codigo 302";
                                    break;
                                case "303":
                                    error = "Sello no corresponde al emisor - Codigo 303";
                                    break;
                                case "304":
                                    error = "Certificado revocado o caduco - Codigo 304";
                                    break;
                                case "305":
                                    error = "Certificado inválido - Codigo 305";
                                    break;
                                case "310":
                                    error = "Uso de certificado de FIEL inválid - Codigo 310";
                                    break;
                            }
                        }

                        strRespuestaCancelacion = "Error al cancelar comprobante. " + error + " \nPAC UNKNOWN:" + strRespuestaCancelacionPAC;
                        break;
                }
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception("Error al cancelar comprobante. " + ex.Message + " RFC:" + RFCEmisor, ex);
                else throw new Exception("Error al cancelar comprobante. INNER:" + ex.InnerException.Message + " RFC:" + RFCEmisor, ex.InnerException);
            }
            return (strRespuestaCancelacion);
        }     

        #endregion
      #region " PROCEDIMIENTOS QR "

        /// <summary>
        /// Metodo para Generar el Codigo QR.
        /// </summary>
        /// <param name="comprobante">Comprobante Timbrado.</param>
        /// <param name="rutaArchivo">Ruta del Archivo donde se guardará la imagen del QR.</param>
        /// <param name="formatoQR">Formato que tendrá la imagen del Codigo QR.</param>
        public static void GenerarQC(SDK4.CFDI.Comprobante comprobante, string rutaArchivo, FormatoQR formatoQR)
        {
            string qrData = eFact.GetQRData(comprobante);  //Generando la cadena QR 
            eFact.SaveQR(qrData, rutaArchivo, formatoQR);
        }

        public static Bitmap GenerarQC(SDK4.CFDI.Comprobante comprobante)
        {
            string qrData = eFact.GetQRData(comprobante);  //Generando la cadena de QR
            return eFact.GetQRCodeEncoder(qrData);
        }

        private static string GetQRData(SDK4.CFDI.Comprobante comprobante)
        {
            //Deserializar el objeto para obtener el folio fiscal o UUID
            SDK4.CFDI.TimbreFiscalDigital timbre = SDK4.CFDI.TimbreFiscalDigital.Deserialize(comprobante);

            string qrData = string.Format("https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx?&id={0}&re={1}&rr={2}&tt={3}&fe={4}",
                timbre.UUID,
                comprobante.Emisor.Rfc,
                comprobante.Receptor.Rfc,
                comprobante.Total.ToString().Length > 25 ? 
                decimal.Round(comprobante.Total, 6).ToString() :
                comprobante.Total.ToString("#0.######"),
                comprobante.Sello.Substring(comprobante.Sello.Length - 8, 8)
                );

            return qrData;
        }

        private static void SaveQR(string qrData,string rutaArchivo, FormatoQR formatoQR)
        {


            Image img = GetQRCodeEncoder(qrData);
            switch (formatoQR)
            {
                case FormatoQR.JPG:
                    img.Save(rutaArchivo, System.Drawing.Imaging.ImageFormat.Jpeg);
                    break;

                case FormatoQR.PNG:
                    img.Save(rutaArchivo, System.Drawing.Imaging.ImageFormat.Png);
                    break;

                case FormatoQR.BMP:
                    img.Save(rutaArchivo, System.Drawing.Imaging.ImageFormat.Bmp);
                    break;
            }

            img.Dispose(); 
            img = null;
        }

        private static Bitmap GetQRCodeEncoder(string qrData)
        {
            ThoughtWorks.QRCode.Codec.QRCodeEncoder qrCodeEncoder = new ThoughtWorks.QRCode.Codec.QRCodeEncoder();
            qrCodeEncoder.QRCodeEncodeMode = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ENCODE_MODE.BYTE;
            qrCodeEncoder.QRCodeScale = 8;
            qrCodeEncoder.QRCodeErrorCorrect = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.M;
            qrCodeEncoder.QRCodeVersion = 0;
            qrCodeEncoder.QRCodeBackgroundColor = Color.White;
            qrCodeEncoder.QRCodeForegroundColor = Color.Black;

            return (qrCodeEncoder.Encode(qrData, Encoding.UTF8));
        }

        #endregion


        #region "Generar Cadena Original"
        /// <summary>
        /// Genera la cadena original a partir de la estructura del Comprobante
        /// </summary>
        /// <param name="comprobante">Comprobate CFDI</param>
        /// <returns></returns>
        internal static string GenerarCadenaOriginal(SDK4.CFDI.Comprobante comprobante)
        {
            try
            {
                string comprobanteXML = comprobante.Serialize(false);
                return GenerarCadenaOriginalCore(comprobanteXML);
            }
            catch (Exception ex)
            {
                throw new Exception("Ocurrió un error al generar la cadena original.", ex);
            }
        }
        /// <summary>
        /// Genera la cadena original a partir del XML.
        /// </summary>
        /// <param name="XmlString">Xml recibido</param>
        /// <returns></returns>
        internal static string GenerarCadenaOriginal(string XmlString)
        {
            return GenerarCadenaOriginalCore(XmlString);
        }
        private static string GenerarCadenaOriginalCore(string XMLPage)
        {
            string cadenaOriginal;
            string outputString;
            try
            {
                cadenaOriginal = Dramerel.eFact.SDK.Properties.Resources.cadenaoriginal_4_0;

                // Load XML
                System.IO.TextReader tr = new System.IO.StringReader(XMLPage);
                XmlTextReader xmlReader = new XmlTextReader(tr);
                xmlReader.XmlResolver = null;
                XPathDocument xpathDoc = new XPathDocument(xmlReader);

                // Load Xslt
                System.IO.TextReader tr2 = new System.IO.StringReader(cadenaOriginal);
                XmlTextReader tranforma = new XmlTextReader(tr2);
                XslCompiledTransform objTransformador = new XslCompiledTransform();
                objTransformador.Load(tranforma);

                XsltArgumentList args = new XsltArgumentList();
                StringBuilder sb = new StringBuilder();
                TextWriter resultado = new StringWriter(sb);
                objTransformador.Transform(xpathDoc, args, resultado);

                // El Output
                outputString = sb.ToString();
                outputString = removeSpaces(outputString.Trim().Replace("\r\n", ""));
            }
            catch (Exception ex)
            {
                throw new Exception("Ocurrió un error al generar la cadena original.", ex);
            }
            return outputString;
        }
        internal static string removeSpaces(string cadena)
        {
            //Para quitar los espacios en blanco <retencion impuesto="ISR" importe="155.25">        </retencion>
            string campoNoFiscal;
            if (cadena.Contains("|||"))
            {
                campoNoFiscal = cadena.Substring(cadena.IndexOf("|||") + 3);
                campoNoFiscal = campoNoFiscal.Substring(0, campoNoFiscal.IndexOf("||") + 2);
                cadena = cadena.Replace("|||" + campoNoFiscal, "|&#124;&#124;" + campoNoFiscal.Replace("|", "&#124;"));
            }
            string CadenaOriginalSAT = "||";
            string[] arrayCadenaOriginalSAT = cadena.Split(new string[] { "|" }, StringSplitOptions.RemoveEmptyEntries);
            foreach (string cadenaParcial in arrayCadenaOriginalSAT)
            {
                if (cadenaParcial.Trim() != "")
                {
                    CadenaOriginalSAT += cadenaParcial.Trim() + "|";
                }
            }
            CadenaOriginalSAT = CadenaOriginalSAT.Trim() + "|";
            //Fin para quitar los espacios en blanco
            return CadenaOriginalSAT.Replace("&#124;", "|");
        }

        #endregion
        #region "Firmar Sello"
        /// <summary>
        /// Procedimiento privado para firmar un comprobante
        /// </summary>
        /// <param name="cadenaOriginal">Comprobante Fiscal Digital por Internet.</param>
        /// <param name="certificadoDataB">Sello digital (.key)</param>
        private static string GeneraSelloSHA2(string cadenaOriginal, string certificadoDataB)
        {
            try
            {
                RSACryptoServiceProvider RSACryptoService = new RSACryptoServiceProvider();
                RSAPKCS1SignatureFormatter RSASignFormatter;

                UTF8Encoding UTF8 = new UTF8Encoding();
                byte[] hashedDataBytes;
                string hashedDataString = string.Empty;

                string keyAsmString = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificadoDataB);
                //Hashing Using "Secure Hash Algorithm"
                //Convert original string into an array of bytes
                hashedDataBytes = System.Security.Cryptography.SHA256.Create().ComputeHash(UTF8.GetBytes(cadenaOriginal));
                hashedDataString = System.Text.Encoding.UTF8.GetString(hashedDataBytes);

                //Load your key that you want to use to sign with 
                RSACryptoService.FromXmlString(keyAsmString);

                RSASignFormatter = new RSAPKCS1SignatureFormatter(RSACryptoService);
                RSASignFormatter.SetHashAlgorithm("SHA256");

                return Convert.ToBase64String(RSASignFormatter.CreateSignature(hashedDataBytes));

            }
            catch
            {
                return null;
            }
        }
        #endregion
        #region "Generar codigo de barras"

        public static string GetBarcode(string data)
        {
            //https://www.fonts2u.com/code-39.font
            //rutaAppCodeBar y \\bin\\Resources
            string rutaAppCodeBar = System.IO.Path.Combine(
                System.IO.Path.GetDirectoryName(
                    System.IO.Path.GetDirectoryName(
                        System.IO.Path.GetDirectoryName(
                            System.IO.Directory.GetCurrentDirectory()
                        )
                    )
                ), "Dramerel.eFact.SDK\\Resources\\Code39.ttf");
            if (!System.IO.File.Exists(rutaAppCodeBar)) rutaAppCodeBar = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(new Uri(typeof(eFact).Assembly.CodeBase).LocalPath), "Resources", "Code39.ttf");
            
            string textEncoded = string.Empty;
            System.Drawing.Text.PrivateFontCollection pfc = new System.Drawing.Text.PrivateFontCollection();
            pfc.AddFontFile(rutaAppCodeBar);
            FontFamily ff = pfc.Families[0];
            ff = Dramerel.eFact.SDK.Utilerias.FuentePrivada.Familia(rutaAppCodeBar, ff);

            using(Bitmap bitmap = new Bitmap(data.Length * 35, 50))
            {
                using (Graphics graphics = Graphics.FromImage(bitmap))
                {
                    Font font = new Font(ff, 30);
                    PointF point = new PointF(2f, 2f);

                    SolidBrush blackBrush = new SolidBrush(Color.Black);
                    SolidBrush whiteBrush = new SolidBrush(Color.White);
                    graphics.FillRectangle(whiteBrush, 0, 0, bitmap.Width, bitmap.Height);
                    graphics.DrawString("*" + data + "*", font, blackBrush, point);
                }
            
                using(MemoryStream ms = new MemoryStream()){
                    bitmap.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                    textEncoded = Convert.ToBase64String(ms.ToArray());
                }
            }

            return textEncoded;
        }

        #endregion
        #region " PROCEDIMIENTOS PASSPROYECTO DE CANCELACION CFDI 3.3 "

        /// <summary>
        /// Esta función cancela el CFD si ha sido timbrado previamente.
        /// Este método acepta datos del proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="certificadoEmisor">certificado de Sello Digital del emisor.</param>
        /// <param name="comprobanteTimbrado">Comprobante previamete timbrado.</param>
        /// <param name="UrlProxy">Url del servidor de proxy. Si no hay dejar en null.</param>
        /// <param name="PortProxy">Puerto del servidor de proxy. Si no hay dejar en cero.</param>
        /// <param name="userProxy">Nombre de usuario de autenticación del server proxy. Si no hay dejar en null</param>
        /// <param name="pwdProxy">Contraseña de autenticación del servidor proxy. Si no hay dejar en null</param>
        /// <param name="folioSustitucion">Si el Motivo es 01 se debe indicar el folio o UUID que lo Sustituye.</param>
        /// <param name="motivo">Motivo de la Cancelación, ver Tabla de valores para el campo Motivo en Catálogos del Anexo 20 del SAT</param>
        /// <returns>Regresa Res.exitoso de la cancelación.</returns>
        public static CancelcionServiceResponse SolicitudCancelacion(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoEmisor,
            Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy, string folioSustitucion, string motivo)
        {
            return SolicitudCancelacion(licencia, certificadoEmisor, comprobanteTimbrado, folioSustitucion, motivo, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Esta función cancela el CFD si ha sido timbrado previamente.
        /// Este método acepta datos de un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="certificadoEmisor">certificado de Sello Digital del emisor.</param>
        /// <param name="comprobanteTimbrado">Comprobante previamete timbrado.</param>
        /// <param name="myProxy">Proxy de red. En null en caso de no necesitarlo.</param>
        /// <param name="folioSustitucion">Si el Motivo es 01 se debe indicar el folio o UUID que lo Sustituye.</param>
        /// <param name="motivo">Motivo de la Cancelación, ver Tabla de valores para el campo Motivo en Catálogos del Anexo 20 del SAT</param>
        /// <returns>Regresa Res.exitoso de la cancelación.</returns>
        public static CancelcionServiceResponse SolicitudCancelacion(
                                                    Dramerel.eFact.SDK.Comun.Licencia licencia,
                                                    Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoEmisor,
                                                    Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado,
                                                    string folioSustitucion,
                                                    string motivo,
                                                    WebProxy myProxy = null)
        {
            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }
            return SolicitudCancelacionServicio(licencia, certificadoEmisor, comprobanteTimbrado, folioSustitucion, motivo, myProxy);
        }

        internal static CancelcionServiceResponse SolicitudCancelacionServicio(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoEmisor, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, string folioSustitucion, string motivo, WebProxy myProxy)
        {

            //Cancelar PAC
            //Asignar campos necesarios para el PAC
            CancelcionServiceResponse res = new CancelcionServiceResponse();
            string RFCEmisor = comprobanteTimbrado.Emisor.Rfc;

            //Test
            if (ValidTestRFC(licencia.RFC)) { TestMode = true; }

            #endregion

            try
            {
                if (string.IsNullOrEmpty(motivo))
                {
                    throw new Exception("El Motivo debe ser obligatorio.");
                }

                //Si el motivo es 01, entonces el folio de sustitucion es obligatorio
                if (!string.IsNullOrEmpty(motivo) && motivo.Equals("01") && string.IsNullOrEmpty(folioSustitucion))
                {
                    throw new Exception("Para Motivo 01, el Folio de Sustitucion es Obligatorio.");
                }

                //Deserializar el objeto para obtener el folio fiscal o UUID
                SDK4.CFDI.TimbreFiscalDigital timbre = SDK4.CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);

                //Si el folio fiscal y el folio de sustitución son iguales, ocasiona un error del SAT, por lo cual mandamos excepción antes
                //y detenemos el proceso de cancelación
                if (!string.IsNullOrEmpty(folioSustitucion) && timbre.UUID.TrimEnd() == folioSustitucion.TrimEnd())
                {
                    throw new Exception("El UUID: " + timbre.UUID + " debe ser diferente al Folio de Sustitucion: " + folioSustitucion);
                }

                //Construir la cancelación
                XmlDocument xmlXMLParaSolicitudCancelacion = new XmlDocument();
                XmlDeclaration xmldecl = xmlXMLParaSolicitudCancelacion.CreateXmlDeclaration("1.0", "utf-8", null);
                XmlElement xmlCancelacion = xmlXMLParaSolicitudCancelacion.CreateElement("", "Cancelacion", "http://cancelacfd.sat.gob.mx");
                xmlXMLParaSolicitudCancelacion.InsertBefore(xmldecl, xmlXMLParaSolicitudCancelacion.DocumentElement);

                //Standard XML, XSD y XSI
                XmlAttribute xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("xmlns", "xsd", "http://www.w3.org/2000/xmlns/");
                xmlAtt1.InnerText = "http://www.w3.org/2001/XMLSchema";
                xmlCancelacion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("xmlns", "xsi", "http://www.w3.org/2000/xmlns/");
                xmlAtt1.InnerText = "http://www.w3.org/2001/XMLSchema-instance";
                xmlCancelacion.Attributes.Append(xmlAtt1);

                //Propiedades del nodo principal
                xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("RfcEmisor");
                xmlAtt1.Value = RFCEmisor;
                xmlCancelacion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("Fecha");
                xmlAtt1.Value = DateTime.Now.ToString("s");
                xmlCancelacion.Attributes.Append(xmlAtt1);

                XmlElement xmlFolios = xmlXMLParaSolicitudCancelacion.CreateElement("Folios", "http://cancelacfd.sat.gob.mx");

                XmlElement xmlFolio = xmlXMLParaSolicitudCancelacion.CreateElement("Folio", "http://cancelacfd.sat.gob.mx");

                //Si aplica, si el motivo es 01, se agrega el campo FolioSustitucion
                if (!string.IsNullOrEmpty(folioSustitucion))
                {
                    xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("FolioSustitucion");
                    xmlAtt1.InnerText = folioSustitucion;
                    xmlFolio.Attributes.Append(xmlAtt1);
                }

                xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("Motivo");
                xmlAtt1.InnerText = motivo;
                xmlFolio.Attributes.Append(xmlAtt1);


                xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("UUID");
                xmlAtt1.InnerText = timbre.UUID;
                xmlFolio.Attributes.Append(xmlAtt1);

                xmlFolios.AppendChild(xmlFolio);
                xmlCancelacion.AppendChild(xmlFolios);
                xmlXMLParaSolicitudCancelacion.AppendChild(xmlCancelacion);


                //FIRMAR SOLICITUD CANCELACION

                string keyAsmString = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificadoEmisor.DataB);
                RSA keyAsm = RSA.Create();

                keyAsm.FromXmlString(keyAsmString);

                //And, create the signed xml
                SignedXml signedXMLCancelacion = new SignedXml(xmlXMLParaSolicitudCancelacion);
                signedXMLCancelacion.SigningKey = keyAsm;

                Reference reference = new Reference();

                reference.Uri = "";

                XmlDsigEnvelopedSignatureTransform signTransform = new XmlDsigEnvelopedSignatureTransform();
                reference.AddTransform(signTransform);
                signedXMLCancelacion.AddReference(reference);

                byte[] certByteCancelacion = Convert.FromBase64String(certificadoEmisor.DataA);
                var x509CertCancelacion = new System.Security.Cryptography.X509Certificates.X509Certificate(certByteCancelacion);

                KeyInfo keyInfoCancelacion = new KeyInfo();
                KeyInfoX509Data keyInfoDataCancelacion = new KeyInfoX509Data();
                keyInfoDataCancelacion.AddCertificate(x509CertCancelacion);
                keyInfoDataCancelacion.AddIssuerSerial(x509CertCancelacion.Issuer, x509CertCancelacion.GetSerialNumberString());
                keyInfoCancelacion.AddClause(keyInfoDataCancelacion);

                signedXMLCancelacion.KeyInfo = keyInfoCancelacion;
                signedXMLCancelacion.ComputeSignature();

                XmlElement xmlSig = signedXMLCancelacion.GetXml();
                xmlXMLParaSolicitudCancelacion.DocumentElement.AppendChild(xmlXMLParaSolicitudCancelacion.ImportNode(xmlSig, true));

                string xmlCancelacionString = xmlXMLParaSolicitudCancelacion.OuterXml;

                //FIN DE FIRMAR SOLICITUD CANCELACION

                Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServiceResponse cancelacionResponse = null;
                //Servicio PAC Nuevo PASSPROYECTO DE CANCELACION CFDI 3.3

                Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServices CancelacionService = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServices();
                CancelacionService.Timeout = _PACTimeout;
                CancelacionService.Proxy = myProxy;

                //Servicios PAC PROD ATEB 
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;

                //Servicio PAC PRUEBAS ATEB
                if (TestMode)
                {
                    CancelacionService.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    CancelacionService.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    CancelacionService.AuthenticationHeaderValue.UserName = "<PAC_TEST_USER>";
                    CancelacionService.AuthenticationHeaderValue.Password = "<PAC_TEST_PASSWORD>";
                }
                //Servicio PAC PRODUCCIÓN ATEB
                else
                {
                    CancelacionService.Url = "https://cfdi.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    CancelacionService.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    CancelacionService.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    CancelacionService.AuthenticationHeaderValue.Password = licencia.PACContraseña;
                }

                var xmlXMLParaCancelacion = System.Text.Encoding.UTF8.GetBytes(xmlCancelacionString);
                cancelacionResponse = CancelacionService.CancelaCFDIs(xmlXMLParaCancelacion);


                if (string.IsNullOrEmpty(cancelacionResponse.CodigoError))
                {
                    //Construimos el acuse de cancelacion
                    res.XmlAcuseSAT = cancelacionResponse.XmlAcuseSAT;
                }
                else //Hay error al cancelar
                {
                    res.CodigoError = cancelacionResponse.CodigoError;
                    res.Mensaje = cancelacionResponse.Mensaje;
                }
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception(string.Format("Error al cancelar comprobante. EX: {0}. RFC: {1}", ex.Message, RFCEmisor), ex);
                else throw new Exception(string.Format("Error al cancelar comprobante. EX: {0}. RFC: {1}", ex.InnerException.Message, RFCEmisor), ex.InnerException);
            }
            return res;
        }

        /// <summary>
        /// Esta función obtiene la relación de uno o más CFDIs por medio de su origen.
        /// Este método recibe datos para usar con un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="certificadoReceptor">Certificado de Sello Digital del receptor de la peticion; en el caso de Emisor de Comprobante, usar certificado del Emisor de Comprobante y no el del tipo Emisor del Componente</param>
        /// <param name="comprobanteTimbrado">Comprobante previamete timbrado.</param>
        /// <param name="UrlProxy">Url del servidor de proxy. Si no hay dejar en null.</param>
        /// <param name="PortProxy">Puerto del servidor de proxy. Si no hay dejar en cero.</param>
        /// <param name="userProxy">Nombre de usuario de autenticación del server proxy. Si no hay dejar en null</param>
        /// <param name="pwdProxy">Contraseña de autenticación del servidor proxy. Si no hay dejar en null</param>
        /// <returns>Regresa Res.exitoso de la consulta.</returns>
        public static CancelcionServiceResponse ConsultaCFDIRelacionados(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoReceptor,
            Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return ConsultaCFDIRelacionados(licencia, certificadoReceptor, comprobanteTimbrado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Esta función obtiene la relación de uno o más CFDIs por medio de su origen.
        /// Este método acepta datos del proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="certificadoReceptor">Certificado de Sello Digital del receptor de la peticion; en el caso de Emisor de Comprobante, usar certificado del Emisor de Comprobante y no el del tipo Emisor del Componente</param>
        /// <param name="comprobanteTimbrado">Comprobante previamete timbrado.</param>
        /// <param name="myProxy">Proxy de red. En null en caso de no necesitarlo.</param>
        /// <returns>Regresa Res.exitoso de la consulta.</returns>
        public static CancelcionServiceResponse ConsultaCFDIRelacionados(
                                                    Dramerel.eFact.SDK.Comun.Licencia licencia,
                                                    Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoReceptor,
                                                    Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado,
                                                    WebProxy myProxy = null)
        {
            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            //Cancelar PAC
            //Asignar campos necesarios para el PAC
            CancelcionServiceResponse res = new CancelcionServiceResponse();
            string RFCReceptor = comprobanteTimbrado.Receptor.Rfc;
            string RfcPacEnviaSolicitud = string.Empty;
            string UUID = string.Empty;



            //Test
            if (ValidTestRFC(licencia.RFC)) { TestMode = true; }

            #endregion

            try
            {
                //Deserializar el objeto para obtener el folio fiscal o UUID
                SDK4.CFDI.TimbreFiscalDigital timbre = SDK4.CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);
                UUID = timbre.UUID;

                RfcPacEnviaSolicitud = "ASE0209252Q1";

                //Construir la peticion para la consulta
                XmlDocument xmlXMLParaSolicitudPeticion = new XmlDocument();
                XmlDeclaration xmldecl = xmlXMLParaSolicitudPeticion.CreateXmlDeclaration("1.0", "utf-8", null);
                XmlElement xmlPeticion = xmlXMLParaSolicitudPeticion.CreateElement("", "PeticionConsultaRelacionados", "http://cancelacfd.sat.gob.mx");
                xmlXMLParaSolicitudPeticion.InsertBefore(xmldecl, xmlXMLParaSolicitudPeticion.DocumentElement);

                //Standard XML, XSD y XSI
                XmlAttribute xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("xmlns", "xsd", "http://www.w3.org/2000/xmlns/");
                xmlAtt1.InnerText = "http://www.w3.org/2001/XMLSchema";
                xmlPeticion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("xmlns", "xsi", "http://www.w3.org/2000/xmlns/");
                xmlAtt1.InnerText = "http://www.w3.org/2001/XMLSchema-instance";
                xmlPeticion.Attributes.Append(xmlAtt1);

                //Propiedades del nodo principal
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("RfcReceptor");
                xmlAtt1.Value = RFCReceptor;
                xmlPeticion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("RfcPacEnviaSolicitud");
                xmlAtt1.Value = RfcPacEnviaSolicitud;
                xmlPeticion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("Uuid");
                xmlAtt1.Value = UUID;
                xmlPeticion.Attributes.Append(xmlAtt1);

                xmlXMLParaSolicitudPeticion.AppendChild(xmlPeticion);

                #region "FirmarPeticionConsulta"

                string keyAsmString = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificadoReceptor.DataB);
                RSA keyAsm = RSA.Create();

                keyAsm.FromXmlString(keyAsmString);

                //And, create the signed xml
                SignedXml signedXMLPeticion = new SignedXml(xmlXMLParaSolicitudPeticion);
                signedXMLPeticion.SigningKey = keyAsm;

                Reference reference = new Reference();
                reference.Uri = "";

                XmlDsigEnvelopedSignatureTransform signTransform = new XmlDsigEnvelopedSignatureTransform();
                reference.AddTransform(signTransform);
                signedXMLPeticion.AddReference(reference);

                byte[] certBytePeticion = Convert.FromBase64String(certificadoReceptor.DataA);
                var x509CertPeticion = new System.Security.Cryptography.X509Certificates.X509Certificate(certBytePeticion);

                KeyInfo keyInfoPeticion = new KeyInfo();
                KeyInfoX509Data keyInfoDataPeticion = new KeyInfoX509Data();
                keyInfoDataPeticion.AddCertificate(x509CertPeticion);
                keyInfoDataPeticion.AddIssuerSerial(x509CertPeticion.Issuer, x509CertPeticion.GetSerialNumberString());
                keyInfoPeticion.AddClause(keyInfoDataPeticion);

                signedXMLPeticion.KeyInfo = keyInfoPeticion;
                signedXMLPeticion.ComputeSignature();

                XmlElement xmlSig = signedXMLPeticion.GetXml();
                xmlXMLParaSolicitudPeticion.DocumentElement.AppendChild(xmlXMLParaSolicitudPeticion.ImportNode(xmlSig, true));

                string xmlPeticionString = xmlXMLParaSolicitudPeticion.OuterXml;

                #endregion
                Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServiceResponse cancelacionResponse = null;

                //Servicio PAC Nuevo PASSPROYECTO DE CANCELACION CFDI 3.3
                Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServices ConsultaService = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServices();
                ConsultaService.Timeout = _PACTimeout;
                ConsultaService.Proxy = myProxy;

                //Servicios PAC PROD ATEB 
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;

                //Servicio PAC PRUEBAS ATEB
                if (TestMode)
                {
                    ConsultaService.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    ConsultaService.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    ConsultaService.AuthenticationHeaderValue.UserName = "<PAC_TEST_USER>";
                    ConsultaService.AuthenticationHeaderValue.Password = "<PAC_TEST_PASSWORD>";
                }
                //Servicio PAC PRODUCCIÓN ATEB
                else
                {
                    ConsultaService.Url = "https://cfdi.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    ConsultaService.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    ConsultaService.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    ConsultaService.AuthenticationHeaderValue.Password = licencia.PACContraseña;
                }

                var xmlXMLParaPeticion = System.Text.Encoding.UTF8.GetBytes(xmlPeticionString);
                cancelacionResponse = ConsultaService.ConsultaRelacionados(xmlXMLParaPeticion);

                if (string.IsNullOrEmpty(cancelacionResponse.CodigoError))
                {
                    //Retornamos el XML con la respuesta del SAT
                    res.XmlAcuseSAT = cancelacionResponse.XmlAcuseSAT;
                }
                else //Hay error al cancelar
                {
                    res.CodigoError = cancelacionResponse.CodigoError;
                    res.Mensaje = cancelacionResponse.Mensaje;
                }
               
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception(string.Format("Error al Consultar CFDI relacionados. EX: {0}. RfcEmisor: {1}, RfcProvCertif: {2}, UUID: {3}",
                    ex.Message, RFCReceptor, RfcPacEnviaSolicitud, UUID), ex);
                else throw new Exception(string.Format("Error al Consultar CFDI relacionados. EX: {0}. RfcEmisor: {1}, RfcProvCertif: {2}, UUID: {3}",
                    ex.InnerException.Message, RFCReceptor, RfcPacEnviaSolicitud, UUID), ex.InnerException);
            }

            return res;
        }

        /// <summary>
        /// Consulta los UUID con la cola de CFDIs cuya petición de Cancelación sea diferente a "Cancelado"
        /// Este método recibe datos para usar con un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia válida proporcionada por Dramerel.</param>
        /// <param name="RFCReceptor">RFC del Receptor del comprobante.</param>
        /// <param name="UrlProxy">Url del servidor de proxy. Si no hay dejar en null.</param>
        /// <param name="PortProxy">Puerto del servidor de proxy. Si no hay dejar en cero.</param>
        /// <param name="userProxy">Nombre de usuario de autenticación del server proxy. Si no hay dejar en null</param>
        /// <param name="pwdProxy">Contraseña de autenticación del servidor proxy. Si no hay dejar en null</param>
        /// <returns>Regresa Res.exitoso de la consulta.</returns>
        public static CancelcionServiceResponse ConsultaPeticionesPendientes(Dramerel.eFact.SDK.Comun.Licencia licencia, string RFCReceptor,
             string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return ConsultaPeticionesPendientes(licencia, RFCReceptor, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Consulta los UUID con la cola de CFDIs cuya petición de Cancelación sea diferente a "Cancelado"
        /// Este método acepta datos de un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia válida proporcionada por Dramerel.</param>
        /// <param name="RFCReceptor">RFC del Receptor del comprobante.</param>
        /// <param name="myProxy">Proxy de red. En null en caso de no necesitarlo.</param>
        /// <returns>Regresa Res.exitoso de la consulta.</returns>
        public static CancelcionServiceResponse ConsultaPeticionesPendientes(
                                                    Dramerel.eFact.SDK.Comun.Licencia licencia,
                                                    string RFCReceptor,
                                                    WebProxy myProxy = null)
        {
            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            //Cancelar PAC
            //Asignar campos necesarios para el PAC
            Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServiceResponse cancelacionResponse = null;
            CancelcionServiceResponse res = new CancelcionServiceResponse();

            //Test
            if (ValidTestRFC(licencia.RFC)) { TestMode = true; }

            #endregion

            try
            {
                //Servicio PAC Nuevo PASSPROYECTO DE CANCELACION CFDI 3.3
                Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServices ConsultaPendienteService = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServices();
                ConsultaPendienteService.Timeout = _PACTimeout;
                ConsultaPendienteService.Proxy = myProxy;

                //Servicios PAC PROD ATEB 
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;

                //Servicio PAC PRUEBAS ATEB
                if (TestMode)
                {
                    ConsultaPendienteService.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    ConsultaPendienteService.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    ConsultaPendienteService.AuthenticationHeaderValue.UserName = "<PAC_TEST_USER>";
                    ConsultaPendienteService.AuthenticationHeaderValue.Password = "<PAC_TEST_PASSWORD>";
                }
                //Servicio PAC PRODUCCIÓN ATEB
                else
                {
                    ConsultaPendienteService.Url = "https://cfdi.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    ConsultaPendienteService.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    ConsultaPendienteService.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    ConsultaPendienteService.AuthenticationHeaderValue.Password = licencia.PACContraseña;
                }


                cancelacionResponse = ConsultaPendienteService.PeticionesPendientes(RFCReceptor);

                if (string.IsNullOrEmpty(cancelacionResponse.CodigoError))
                {
                    //Retornamos el XML con la respuesta del SAT
                    res.XmlAcuseSAT = cancelacionResponse.XmlAcuseSAT;
                }
                else //Hay error al cancelar
                {
                    res.CodigoError = cancelacionResponse.CodigoError;
                    res.Mensaje = cancelacionResponse.Mensaje;
                }

              
                
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception(string.Format("Error al Consultar Peticiones Pendientes. EX: {0}. RfcReceptor: {1}", ex.Message, RFCReceptor), ex);
                else throw new Exception(string.Format("Error al Consultar Peticiones Pendientes. EX: {0}. RfcReceptor: {1}", ex.InnerException.Message, RFCReceptor), ex.InnerException);
            }

            return res;
        }

        /// <summary>
        /// Esta función permite aceptar o rechazar una cancelación de un CFDI, a través de su RFC y su UUID.
        /// Este método recibe datos para usar con un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="certificadoReceptor">Certificado de Sello Digital del receptor de la peticion; en el caso de Emisor de Comprobante, usar certificado del Emisor de Comprobante y no el del tipo Emisor del Componente</param>
        /// <param name="comprobanteTimbrado">Comprobante previamete timbrado.</param>
        /// <param name="respuesta">1= ACEPTACION; 0= RECHAZO</param>
        /// <param name="UrlProxy">Url del servidor de proxy. Si no hay dejar en null.</param>
        /// <param name="PortProxy">Puerto del servidor de proxy. Si no hay dejar en cero.</param>
        /// <param name="userProxy">Nombre de usuario de autenticación del server proxy. Si no hay dejar en null</param>
        /// <param name="pwdProxy">Contraseña de autenticación del servidor proxy. Si no hay dejar en null</param>
        /// <returns>Regresa Res.exitoso de la cancelación.</returns>
        public static CancelcionServiceResponse AceptacionORechazo(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoReceptor,
            Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, eFact.RespuestaSolicitud respuesta, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return AceptacionORechazo(licencia, certificadoReceptor, comprobanteTimbrado, respuesta, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Esta función permite aceptar o rechazar una cancelación de un CFDI, a través de su RFC y su UUID.
        /// Este método acepta datos de un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="certificadoReceptor">Certificado de Sello Digital del receptor de la peticion; en el caso de Emisor de Comprobante, usar certificado del Emisor de Comprobante y no el del tipo Emisor del Componente</param>
        /// <param name="comprobanteTimbrado">Comprobante previamete timbrado.</param>
        /// <param name="respuesta">1= ACEPTACION; 0= RECHAZO</param>
        /// <param name="myProxy">Proxy de red. En null en caso de no necesitarlo.</param>
        /// <returns>Regresa Res.exitoso de la cancelación.</returns>
        public static CancelcionServiceResponse AceptacionORechazo(
                                                    Dramerel.eFact.SDK.Comun.Licencia licencia,
                                                    Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoReceptor,
                                                    Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado,
                                                    eFact.RespuestaSolicitud respuesta,
                                                    WebProxy myProxy = null)
        {
            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }
            return AceptacionORechazoServicio(licencia, certificadoReceptor, comprobanteTimbrado, respuesta, myProxy);
        }

        internal static CancelcionServiceResponse AceptacionORechazoServicio(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoReceptor, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, eFact.RespuestaSolicitud respuesta, WebProxy myProxy)
        {

            //Cancelar PAC
            //Asignar campos necesarios para el PAC
            CancelcionServiceResponse res = new CancelcionServiceResponse();
            string RFCReceptor = comprobanteTimbrado.Receptor.Rfc;
            string RfcPacEnviaSolicitud = string.Empty;
            string UUID = string.Empty;


            //Test
            if (ValidTestRFC(licencia.RFC)) { TestMode = true; }

            #endregion
            try
            {
                //Deserializar el objeto para obtener el folio fiscal o UUID
                SDK4.CFDI.TimbreFiscalDigital timbre = SDK4.CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);
                UUID = timbre.UUID;

                RfcPacEnviaSolicitud = "ASE0209252Q1";

                //Construir la peticion para la consulta
                XmlDocument xmlXMLParaSolicitudPeticion = new XmlDocument();
                XmlDeclaration xmldecl = xmlXMLParaSolicitudPeticion.CreateXmlDeclaration("1.0", "utf-8", null);
                XmlElement xmlPeticion = xmlXMLParaSolicitudPeticion.CreateElement("", "SolicitudAceptacionRechazo", "http://cancelacfd.sat.gob.mx");
                xmlXMLParaSolicitudPeticion.InsertBefore(xmldecl, xmlXMLParaSolicitudPeticion.DocumentElement);

                //Standard XML, XSD y XSI
                XmlAttribute xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("xmlns", "xsd", "http://www.w3.org/2000/xmlns/");
                xmlAtt1.InnerText = "http://www.w3.org/2001/XMLSchema";
                xmlPeticion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("xmlns", "xsi", "http://www.w3.org/2000/xmlns/");
                xmlAtt1.InnerText = "http://www.w3.org/2001/XMLSchema-instance";
                xmlPeticion.Attributes.Append(xmlAtt1);

                //Propiedades del nodo principal
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("RfcPacEnviaSolicitud");
                xmlAtt1.Value = RfcPacEnviaSolicitud;
                xmlPeticion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("RfcReceptor");
                xmlAtt1.Value = RFCReceptor;
                xmlPeticion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("Fecha");
                xmlAtt1.Value = DateTime.Now.ToString("s");
                xmlPeticion.Attributes.Append(xmlAtt1);

                XmlElement xmlFolios = xmlXMLParaSolicitudPeticion.CreateElement("Folios", "http://cancelacfd.sat.gob.mx");

                XmlElement xmlUUID = xmlXMLParaSolicitudPeticion.CreateElement("UUID", "http://cancelacfd.sat.gob.mx");
                XmlElement xmlRespuesta = xmlXMLParaSolicitudPeticion.CreateElement("Respuesta", "http://cancelacfd.sat.gob.mx");


                xmlUUID.InnerText = UUID;
                xmlRespuesta.InnerText = respuesta.ToString();

                xmlFolios.AppendChild(xmlUUID);
                xmlFolios.AppendChild(xmlRespuesta);

                xmlPeticion.AppendChild(xmlFolios);

                xmlXMLParaSolicitudPeticion.AppendChild(xmlPeticion);



                #region "FirmarPeticionConsulta"
                //Decodificar llave privada del certificado
                string keyAsmString = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificadoReceptor.DataB);
                RSA keyAsm = RSA.Create();

                keyAsm.FromXmlString(keyAsmString);

                //And, create the signed xml
                SignedXml signedXMLPeticion = new SignedXml(xmlXMLParaSolicitudPeticion);
                signedXMLPeticion.SigningKey = keyAsm;

                Reference reference = new Reference();
                reference.Uri = "";

                XmlDsigEnvelopedSignatureTransform signTransform = new XmlDsigEnvelopedSignatureTransform();
                reference.AddTransform(signTransform);
                signedXMLPeticion.AddReference(reference);

                byte[] certBytePeticion = Convert.FromBase64String(certificadoReceptor.DataA);
                var x509CertPeticion = new System.Security.Cryptography.X509Certificates.X509Certificate(certBytePeticion);

                KeyInfo keyInfoPeticion = new KeyInfo();
                KeyInfoX509Data keyInfoDataPeticion = new KeyInfoX509Data();
                keyInfoDataPeticion.AddCertificate(x509CertPeticion);
                keyInfoDataPeticion.AddIssuerSerial(x509CertPeticion.Issuer, x509CertPeticion.GetSerialNumberString());
                keyInfoPeticion.AddClause(keyInfoDataPeticion);

                signedXMLPeticion.KeyInfo = keyInfoPeticion;
                signedXMLPeticion.ComputeSignature();

                XmlElement xmlSig = signedXMLPeticion.GetXml();
                xmlXMLParaSolicitudPeticion.DocumentElement.AppendChild(xmlXMLParaSolicitudPeticion.ImportNode(xmlSig, true));

                string xmlAceptacionString = xmlXMLParaSolicitudPeticion.OuterXml;

                #endregion

                Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServiceResponse cancelacionResponse = null;

                //Servicio PAC Nuevo PASSPROYECTO DE CANCELACION CFDI 3.3
                Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServices AceptacionRechazoService = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServices();
                AceptacionRechazoService.Timeout = _PACTimeout;
                AceptacionRechazoService.Proxy = myProxy;

                //Servicios PAC PROD ATEB 
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;

                //Servicio PAC PRUEBAS ATEB
                if (TestMode)
                {
                    AceptacionRechazoService.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    AceptacionRechazoService.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    AceptacionRechazoService.AuthenticationHeaderValue.UserName = "<PAC_TEST_USER>";
                    AceptacionRechazoService.AuthenticationHeaderValue.Password = "<PAC_TEST_PASSWORD>";
                }
                //Servicio PAC PRODUCCIÓN ATEB
                else
                {
                    AceptacionRechazoService.Url = "https://cfdi.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    AceptacionRechazoService.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    AceptacionRechazoService.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    AceptacionRechazoService.AuthenticationHeaderValue.Password = licencia.PACContraseña;
                }

                var xmlXMLParaPeticion = System.Text.Encoding.UTF8.GetBytes(xmlAceptacionString);
                cancelacionResponse = AceptacionRechazoService.AceptacionRechazo(xmlXMLParaPeticion);
                if (string.IsNullOrEmpty(cancelacionResponse.CodigoError))
                {
                    //Retornamos el XML con la respuesta del SAT
                    res.XmlAcuseSAT = cancelacionResponse.XmlAcuseSAT;
                }
                else //Hay error al cancelar
                {
                    res.CodigoError = cancelacionResponse.CodigoError;
                    res.Mensaje = cancelacionResponse.Mensaje;
                }

            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception(string.Format("Error al AceptacionRechazo. EX: {0}. RFCReceptor: {1}, RfcPacEnviaSolicitud: {2}, UUID: {3}",
                    ex.Message, RFCReceptor, RfcPacEnviaSolicitud, UUID), ex);
                else throw new Exception(string.Format("Error al AceptacionRechazo. EX: {0}. RFCReceptor: {1}, RfcPacEnviaSolicitud: {2}, UUID: {3}",
                    ex.InnerException.Message, RFCReceptor, RfcPacEnviaSolicitud, UUID), ex.InnerException);
            }

            return res;
        }


        /// <summary>
        /// Este método consulta una vigencia del CFDi usando el WEBSERVICE del COFIDI.
        /// Con este método no se obtiene, el estatus del PAC.
        /// Este método recibe datos para usar con un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="comprobanteTimbrado">Comprobante timbrado previamente</param>
        /// <returns>ConsultaServiceResponse con lo recibido por SAT.</returns>
        public static ConsultaServiceResponse ConsultaVigencia(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return ConsultaVigencia(licencia, comprobanteTimbrado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Este método consulta una vigencia del CFDi usando el WEBSERVICE del COFIDI.
        /// Con este método no se obtiene, el estatus del PAC.
        /// Este método acepta datos de un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="comprobanteTimbrado">Comprobante timbrado previamente</param>
        /// <param name="myProxy">Proxy de red. En null en caso de no necesitarlo.</param>
        /// <returns>ConsultaServiceResponse con lo recibido por SAT.</returns>
        public static ConsultaServiceResponse ConsultaVigencia(
                                                    Dramerel.eFact.SDK.Comun.Licencia licencia,
                                                    Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado,
                                                    WebProxy myProxy = null)
        {
            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }
            return ConsultaVigenciaServicio(licencia, comprobanteTimbrado, myProxy);
        }

        internal static ConsultaServiceResponse ConsultaVigenciaServicio(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, WebProxy myProxy)
        {

            //Test
            if (ValidTestRFC(licencia.RFC)) { TestMode = true; }
            #endregion

            ConsultaServiceResponse cr = new ConsultaServiceResponse();
            try
            {
                //Extraemos el UUID del timbre
                SDK4.CFDI.TimbreFiscalDigital timbre = SDK4.CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);
                //Se llamará al WEBSERVICE del PROXYPAC
                Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.ConsultaVigenciaResp cva = null;



                var cancelarCFDs = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServices();
                cancelarCFDs.Timeout = _PACTimeout;
                cancelarCFDs.Proxy = myProxy;
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
                if (TestMode)
                {
                    cancelarCFDs.Url = "https://develop.timbrado.com.mx/CancelacionServices.asmx";
                    cancelarCFDs.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    cancelarCFDs.AuthenticationHeaderValue.UserName = "<PAC_TEST_USER>";
                    cancelarCFDs.AuthenticationHeaderValue.Password = "<PAC_TEST_PASSWORD>";
                }
                else
                {
                    cancelarCFDs.Url = "https://cfdi.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    cancelarCFDs.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    cancelarCFDs.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    cancelarCFDs.AuthenticationHeaderValue.Password = licencia.PACContraseña;
                }
                cva = cancelarCFDs.ConsultaVigencia(
                                    comprobanteTimbrado.Emisor.Rfc,
                                    comprobanteTimbrado.Receptor.Rfc,
                                    comprobanteTimbrado.Total.ToString().Length > 25 ? decimal.Round(comprobanteTimbrado.Total, 6).ToString() : comprobanteTimbrado.Total.ToString("#0.######"),
                                    timbre.UUID);
                if (cva == null) throw new Exception("Error ConsultaVigencia Acuse Nulo.");
                cr.CodigoError = cva.CodigoError;
                cr.Mensaje = cva.Mensaje;
                cr.CodigoEstatus = cva.CodigoEstatus;
                cr.Estado = cva.Estado;
                cr.EsCancelable = cva.EsCancelable;
                cr.EstatusCancelacion = cva.EstatusCancelacion;
                cr.intEstatus = cva.intEstatus;
                cr.FechaConsulta = cva.FechaConsulta;
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception("Error ConsultaVigencia. " + ex.Message + Environment.NewLine + ex.StackTrace, ex);
                else throw new Exception("Error ConsultaVigencia. INNER:" + ex.InnerException.Message + Environment.NewLine + ex.InnerException.StackTrace, ex.InnerException);
            }

            return cr;
        }

        /// <summary>
        /// Este método consulta una vigencia del CFDi usando el WEBSERVICE del SAT (Esperar 48 hrs para uso en Prod.)
        /// Este método acepta datos de un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="RFCEmisor">RFC Emisor del Comprobante.</param>
        /// <param name="RFCReceptor">RFC Receptor del Comprobante.</param>
        /// <param name="total">Totdal de la factura.</param>
        /// <param name="UUID">UUID del CFDI.</param>
        /// <param name="myProxy">Proxy de red en caso de necesitarlo. </param>
        /// <returns>ConsultaServiceResponse con lo recibido por SAT.</returns>
        public static ConsultaServiceResponse ConsultaQRSAT(
                                                    Dramerel.eFact.SDK.Comun.Licencia licencia,
                                                    string RFCEmisor,
                                                    string RFCReceptor,
                                                    decimal total,
                                                    string UUID,
                                                    WebProxy myProxy = null)
        {

            Dramerel.eFact.SDK4.CFDI.Comprobante objCFDI = new Dramerel.eFact.SDK4.CFDI.Comprobante();
            objCFDI.Emisor = new Dramerel.eFact.SDK4.CFDI.ComprobanteEmisor();
            objCFDI.Emisor.Rfc = RFCEmisor;
            
            objCFDI.Receptor = new Dramerel.eFact.SDK4.CFDI.ComprobanteReceptor();
            objCFDI.Receptor.Rfc = RFCReceptor;

            objCFDI.Total = total;

            Dramerel.eFact.SDK4.CFDI.TimbreFiscalDigital objCFDI_Timbre = new Dramerel.eFact.SDK4.CFDI.TimbreFiscalDigital();
            objCFDI_Timbre.UUID = UUID;
            objCFDI.AgregarComplementoTimbre(objCFDI_Timbre);


            return ConsultaQRSAT(licencia, objCFDI, myProxy);
        }

     
        /// <summary>
        /// Este método consulta una vigencia del CFDi usando el WEBSERVICE del SAT (Esperar 48 hrs para uso en Prod.)
        /// Este método recibe datos para usar con un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="comprobanteTimbrado">Comprobante timbrado previamente</param>
        /// <param name="UrlProxy">Url del servidor de proxy. Si no hay dejar en null.</param>
        /// <param name="PortProxy">Puerto del servidor de proxy. Si no hay dejar en cero.</param>
        /// <param name="userProxy">Nombre de usuario de autenticación del server proxy. Si no hay dejar en null</param>
        /// <param name="pwdProxy">Contraseña de autenticación del servidor proxy. Si no hay dejar en null</param>
        /// <returns>ConsultaServiceResponse con lo recibido por SAT.</returns>
        public static ConsultaServiceResponse ConsultaQRSAT(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return ConsultaQRSAT(licencia, comprobanteTimbrado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Este método consulta una vigencia del CFDi usando el WEBSERVICE del SAT (Esperar 48 hrs para uso en Prod.)
        /// Este método acepta datos de un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="comprobanteTimbrado">Comprobante timbrado previamente</param>
        /// <param name="myProxy">Proxy de red en caso de necesitarlo. </param>
        /// <returns>ConsultaServiceResponse con lo recibido por SAT.</returns>
        public static ConsultaServiceResponse ConsultaQRSAT(
                                                    Dramerel.eFact.SDK.Comun.Licencia licencia,
                                                    Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado,
                                                    WebProxy myProxy = null)
        {
            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }
            return ConsultaQRSATServicio(licencia, comprobanteTimbrado, myProxy);
        }

        internal static ConsultaServiceResponse ConsultaQRSATServicio(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, WebProxy myProxy)
        {

            //Test
            if (ValidTestRFC(licencia.RFC)) { TestMode = true; }
            else
            {
                if (!comprobanteTimbrado.Emisor.Rfc.Equals(licencia.RFC) && !comprobanteTimbrado.Receptor.Rfc.Equals(licencia.RFC)) throw new Exception("RFC Emisor o Receptor de comprobante no concuerda con RFC de licencia.");
            }
            #endregion

            ConsultaServiceResponse cr = new ConsultaServiceResponse();

            try
            {
                //Extraemos el UUID del timbre
                SDK4.CFDI.TimbreFiscalDigital timbre = SDK4.CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);
                //Se llamará al WEBSERVICE del SAT
                //En format ?re={re}&rr={rr}&tt={tt}&id={id}
                string queryEncode = string.Format("?re={0}&rr={1}&tt={2}&id={3}",
                    comprobanteTimbrado.Emisor.Rfc.Replace("&", "&amp;"),
                    comprobanteTimbrado.Receptor.Rfc.Replace("&", "&amp;"),
                    comprobanteTimbrado.Total.ToString().Length > 25 ? decimal.Round(comprobanteTimbrado.Total, 6).ToString() : comprobanteTimbrado.Total.ToString("#0.######"),
                    timbre.UUID);

                Dramerel.eFact.SDK.SAT.Pruebas.ConsultaCFDIService.Acuse objCAcuse = null;
                Dramerel.eFact.SDK.SAT.Pruebas.ConsultaCFDIService.ConsultaCFDIService wsConsultaService = new Dramerel.eFact.SDK.SAT.Pruebas.ConsultaCFDIService.ConsultaCFDIService();

                wsConsultaService.Timeout = _PACTimeout;
                wsConsultaService.Proxy = myProxy;
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;

                if (TestMode)
                {
                    wsConsultaService.Url = "https://pruebacfdiconsultaqr.cloudapp.net/ConsultaCFDIService.svc";
                    //https://pruebacfdiconsultaqr.cloudapp.net/ConsultaCFDIService.svc?wsdl
                    ServicePointManager.ServerCertificateValidationCallback = delegate(object s, System.Security.Cryptography.X509Certificates.X509Certificate certificate, System.Security.Cryptography.X509Certificates.X509Chain chain, System.Net.Security.SslPolicyErrors sslPolicyErrors)
                    {
                        if (sslPolicyErrors == System.Net.Security.SslPolicyErrors.None) return true;
                        //Solo se tolera el certificado del servidor de pruebas del SAT
                        var request = s as HttpWebRequest;
                        return request != null && request.RequestUri.Host.Equals("pruebacfdiconsultaqr.cloudapp.net", StringComparison.OrdinalIgnoreCase);
                    };
                }
                else
                {
                    wsConsultaService.Url = "https://consultaqr.facturaelectronica.sat.gob.mx/ConsultaCFDIService.svc";
                    //https://consultaqr.facturaelectronica.sat.gob.mx/ConsultaCFDIService.svc?wsdl
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                }

                //Invocamos el servicio para obtener su estatus
                objCAcuse = wsConsultaService.Consulta(queryEncode);
                if (objCAcuse == null) throw new Exception("Error ConsultaQRSAT Acuse Nulo.");
                cr.CodigoError = objCAcuse.CodigoEstatus;
                cr.Mensaje = objCAcuse.Estado;
                cr.CodigoEstatus = objCAcuse.CodigoEstatus;
                cr.Estado = objCAcuse.Estado;
                cr.EsCancelable = objCAcuse.EsCancelable;
                cr.EstatusCancelacion = objCAcuse.EstatusCancelacion;
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception("Error ConsultaQRSAT. " + ex.Message + Environment.NewLine + ex.StackTrace, ex);
                else throw new Exception("Error ConsultaQRSAT. INNER:" + ex.InnerException.Message + Environment.NewLine + ex.InnerException.StackTrace, ex.InnerException);
            }

            return cr;
        }

        #endregion

        #region " PROCEDIMIENTOS NO UTILIZADOS ACTUALMENTE"

        /// <summary>
        /// Valida y Sella un comprobante ya firmado, para que ya pueda ser entregado al cliente de forma fisica o electronica.
        /// El componente recibe el Comprobante firmado y lo envia a timbrar con el servicio PAC Timbrado de Ateb NEW, a su vez
        /// utiliza la licencia para realizar la validación de la transacción.
        /// Este método recibe datos para usar con un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="comprobanteFirmado">Comprobante ya firmado.</param>
        /// <param name="UrlProxy">Url del servidor de proxy. Si no hay dejar en null.</param>
        /// <param name="PortProxy">Puerto del servidor de proxy. Si no hay dejar en cero.</param>
        /// <param name="userProxy">Nombre de usuario de autenticación del server proxy. Si no hay dejar en null</param>
        /// <param name="pwdProxy">Contraseña de autenticación del servidor proxy. Si no hay dejar en null</param>
        /// <returns>Regresa la estructura Comprobante Firmado y Sellado en Carpeta Fiscal Ateb.</returns>
        public static Dramerel.eFact.SDK4.CFDI.Comprobante TimbrarComprobanteNew(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteFirmado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return TimbrarComprobanteNew(licencia, comprobanteFirmado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Valida y Sella un comprobante ya firmado, para que ya pueda ser entregado al cliente de forma fisica o electronica.
        /// El componente recibe el Comprobante firmado y lo envia a timbrar con el servicio PAC Timbrado de Ateb NEW, a su vez
        /// utiliza la licencia para realizar la validación de la transacción.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="comprobanteFirmado">Comprobante ya firmado.</param>
        /// <param name="myProxy">Proxy de red. En null en caso de no necesitarlo.</param>
        /// <returns>Regresa la estructura Comprobante Firmado y Sellado en Carpeta Fiscal Ateb.</returns>
        public static Dramerel.eFact.SDK4.CFDI.Comprobante TimbrarComprobanteNew(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteFirmado, WebProxy myProxy = null)
        {
            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }
            #endregion
            Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteParaTimbrar = comprobanteFirmado.Clone();
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
            #region "Timbrar CFD"
            try
            {
                Dramerel.eFact.SDK.PAC.Pruebas.CancelacionTimbrado.Response respuestaTimbrado;
                Dramerel.eFact.SDK.PAC.Pruebas.CancelacionTimbrado.ResponseHeader headersTimbrado;


                Dramerel.eFact.SDK.PAC.Pruebas.CancelacionTimbrado.CancelacionServices wsTimbradoService = new Dramerel.eFact.SDK.PAC.Pruebas.CancelacionTimbrado.CancelacionServices();
                wsTimbradoService.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Pruebas.CancelacionTimbrado.AuthenticationHeader();
                wsTimbradoService.Proxy = myProxy;
                wsTimbradoService.Timeout = _PACTimeout;
                wsTimbradoService.Url = "http://203.0.113.67:81/CancelacionTimbrado/wsTimbrado.asmx";
                wsTimbradoService.AuthenticationHeaderValue.UserName = "<PAC_TEST_USER>";
                wsTimbradoService.AuthenticationHeaderValue.Password = "<PAC_TEST_PASSWORD>";

                wsTimbradoService.TestConfigHeaderValue = new Dramerel.eFact.SDK.PAC.Pruebas.CancelacionTimbrado.TestConfigHeader();
                wsTimbradoService.TestConfigHeaderValue.TimbrarDuplicados = false;
                var xmlCFDI = System.Text.Encoding.UTF8.GetBytes(comprobanteFirmado.Serialize(false));
                respuestaTimbrado = wsTimbradoService.GeneraTimbre(xmlCFDI);
                headersTimbrado = wsTimbradoService.ResponseHeaderValue;

                if (headersTimbrado == null)
                {
                    var strError = string.Empty;
                    if (respuestaTimbrado == null || respuestaTimbrado.Error == null)
                        strError = string.Format("New Servicio Timbrado ATEB. PACHeaders=NULL; PACServiceResult=NULL");
                    else strError = string.Format("New Servicio Timbrado ATEB. PACHeaders=NULL; PACServiceResult={0}; PACServiceResultTimbre={1}", DigestResponseErrorPACNew(respuestaTimbrado.Error), respuestaTimbrado.Timbre);
                    throw new Exception(strError);
                }

                if (headersTimbrado.Estatus.Equals(1))
                {
                    XmlDocument xmlPAC = new XmlDocument();
                    xmlPAC.LoadXml(respuestaTimbrado.Timbre);
                    if (comprobanteParaTimbrar.Complemento == null) comprobanteParaTimbrar.Complemento = new SDK4.CFDI.ComprobanteComplemento();
                    comprobanteParaTimbrar.Complemento.Any.Add(xmlPAC.DocumentElement);
                }
                else
                {
                    if (respuestaTimbrado == null || respuestaTimbrado.Error == null)
                        throw new Exception(string.Format("New Servicio Timbrado ATEB. PACHeaders:{0}; PACServiceError:NULL", DigestHeaderResponsePACNew(headersTimbrado)));
                    else
                        throw new Exception(string.Format("New Servicio Timbrado ATEB. PACHeaders:{0}; PACServiceError:{1}", DigestHeaderResponsePACNew(headersTimbrado), DigestResponseErrorPACNew(respuestaTimbrado.Error)));
                }
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception("New SDK " + VersionSDK() + " Error al generar timbre. EX:" + ex.Message + Environment.NewLine + ex.StackTrace, ex);
                else throw new Exception("New SDK " + VersionSDK() + " Error al generar timbre. INNEREX:" + ex.InnerException.Message + Environment.NewLine + ex.InnerException.StackTrace, ex.InnerException);
            }
            #endregion
            return comprobanteParaTimbrar;
        }

        /// <summary>
        /// Regresa el texto de los header recibidos por el PAC.
        /// </summary>
        /// <param name="_resHeader">Estructura de Headers.</param>
        /// <returns></returns>
        private static string DigestHeaderResponsePACNew(Dramerel.eFact.SDK.PAC.Pruebas.CancelacionTimbrado.ResponseHeader _resHeader)
        {
            var str = " trackId:{0}" + Environment.NewLine +
                      " RequestDateTime:{1}" + Environment.NewLine +
                      " IPCaller:{2}" + Environment.NewLine +
                      " ClienteId:{3}" + Environment.NewLine +
                      " Estatus:{4}" + Environment.NewLine +
                      " ID:{5}" + Environment.NewLine +
                      " Detail:{6}" + Environment.NewLine +
                      " Ambiente:{7}";
            return string.Format(str, _resHeader.trackId, _resHeader.RequestDateTime, _resHeader.IPCaller, _resHeader.ClienteId, _resHeader.Estatus, _resHeader.ID, _resHeader.Detail, _resHeader.Ambiente);
        }

        /// <summary>
        /// Regresa el texto del error recibido por el PAC.
        /// </summary>
        /// <param name="_resError">Estructura de Errores.</param>
        /// <returns></returns>
        private static string DigestResponseErrorPACNew(Dramerel.eFact.SDK.PAC.Pruebas.CancelacionTimbrado.ResponseError _resError)
        {
            string arrayErroresVerificacion = string.Empty;
            if (_resError.ErroresVerificacion != null)
            {

                foreach (var error in _resError.ErroresVerificacion)
                {
                    arrayErroresVerificacion = arrayErroresVerificacion + string.Format(Environment.NewLine + " Codigo={0} Descripcion={1}", error.Codigo, error.Descripcion);
                }
                return string.Format(" Codigo={0} Descripcion={1}" + Environment.NewLine +
                                     " ErroresVerificacion={2}", _resError.Codigo, _resError.Descripcion, arrayErroresVerificacion);

            }
            else
            {
                return string.Format(" Codigo={0} Descripcion={1}", _resError.Codigo, _resError.Descripcion);
            }
        }

        /// <summary>
        /// Esta función cancela el CFD si ha sido timbrado previamente y este si es PAC NEW.
        /// Este método acepta datos del proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="certificadoEmisor">certificado de Sello Digital del emisor.</param>
        /// <param name="comprobanteTimbrado">Comprobante previamete timbrado.</param>
        /// <param name="UrlProxy">Url del servidor de proxy. Si no hay dejar en null.</param>
        /// <param name="PortProxy">Puerto del servidor de proxy. Si no hay dejar en cero.</param>
        /// <param name="userProxy">Nombre de usuario de autenticación del server proxy. Si no hay dejar en null</param>
        /// <param name="pwdProxy">Contraseña de autenticación del servidor proxy. Si no hay dejar en null</param>
        /// <returns>Regresa Res.exitoso de la cancelación.</returns>
        public static CancelcionServiceResponse SolicitudCancelacionNew(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoEmisor,
            Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return SolicitudCancelacionNew(licencia, certificadoEmisor, comprobanteTimbrado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Esta función cancela el CFD si ha sido timbrado previamente y este si es PAC NEW.
        /// Este método acepta datos de un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="certificadoEmisor">certificado de Sello Digital del emisor.</param>
        /// <param name="comprobanteTimbrado">Comprobante previamete timbrado.</param>
        /// <param name="myProxy">Proxy de red. En null en caso de no necesitarlo.</param>
        /// <returns>Regresa Res.exitoso de la cancelación.</returns>
        public static CancelcionServiceResponse SolicitudCancelacionNew(
                                                    Dramerel.eFact.SDK.Comun.Licencia licencia,
                                                    Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoEmisor,
                                                    Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado,
                                                    WebProxy myProxy = null)
        {

            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            //Cancelar PAC
            //Asignar campos necesarios para el PAC
            CancelcionServiceResponse res = new CancelcionServiceResponse();
            string RFCEmisor = comprobanteTimbrado.Emisor.Rfc;

            #endregion
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
            try
            {
                //Deserializar el objeto para obtener el folio fiscal o UUID
                SDK4.CFDI.TimbreFiscalDigital timbre = SDK4.CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);


                //Construir la cancelación
                XmlDocument xmlXMLParaSolicitudCancelacion = new XmlDocument();
                XmlDeclaration xmldecl = xmlXMLParaSolicitudCancelacion.CreateXmlDeclaration("1.0", "utf-8", null);
                XmlElement xmlCancelacion = xmlXMLParaSolicitudCancelacion.CreateElement("", "Cancelacion", "http://cancelacfd.sat.gob.mx");
                xmlXMLParaSolicitudCancelacion.InsertBefore(xmldecl, xmlXMLParaSolicitudCancelacion.DocumentElement);

                //Standard XML, XSD y XSI
                XmlAttribute xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("xmlns", "xsd", "http://www.w3.org/2000/xmlns/");
                xmlAtt1.InnerText = "http://www.w3.org/2001/XMLSchema";
                xmlCancelacion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("xmlns", "xsi", "http://www.w3.org/2000/xmlns/");
                xmlAtt1.InnerText = "http://www.w3.org/2001/XMLSchema-instance";
                xmlCancelacion.Attributes.Append(xmlAtt1);

                //Propiedades del nodo principal
                xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("RfcEmisor");
                xmlAtt1.Value = RFCEmisor;
                xmlCancelacion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudCancelacion.CreateAttribute("Fecha");
                xmlAtt1.Value = DateTime.Now.ToString("s");
                xmlCancelacion.Attributes.Append(xmlAtt1);

                XmlElement xmlFolios = xmlXMLParaSolicitudCancelacion.CreateElement("Folios", "http://cancelacfd.sat.gob.mx");

                XmlElement xmlUUID = xmlXMLParaSolicitudCancelacion.CreateElement("UUID", "http://cancelacfd.sat.gob.mx");

                xmlUUID.InnerText = timbre.UUID;

                xmlFolios.AppendChild(xmlUUID);
                xmlCancelacion.AppendChild(xmlFolios);
                xmlXMLParaSolicitudCancelacion.AppendChild(xmlCancelacion);


                //FIRMAR SOLICITUD CANCELACION

                string keyAsmString = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificadoEmisor.DataB);
                RSA keyAsm = RSA.Create();

                keyAsm.FromXmlString(keyAsmString);

                //And, create the signed xml
                SignedXml signedXMLCancelacion = new SignedXml(xmlXMLParaSolicitudCancelacion);
                signedXMLCancelacion.SigningKey = keyAsm;

                Reference reference = new Reference();

                reference.Uri = "";

                XmlDsigEnvelopedSignatureTransform signTransform = new XmlDsigEnvelopedSignatureTransform();
                reference.AddTransform(signTransform);
                signedXMLCancelacion.AddReference(reference);

                byte[] certByteCancelacion = Convert.FromBase64String(certificadoEmisor.DataA);
                var x509CertCancelacion = new System.Security.Cryptography.X509Certificates.X509Certificate(certByteCancelacion);

                KeyInfo keyInfoCancelacion = new KeyInfo();
                KeyInfoX509Data keyInfoDataCancelacion = new KeyInfoX509Data();
                keyInfoDataCancelacion.AddCertificate(x509CertCancelacion);
                keyInfoDataCancelacion.AddIssuerSerial(x509CertCancelacion.Issuer, x509CertCancelacion.GetSerialNumberString());
                keyInfoCancelacion.AddClause(keyInfoDataCancelacion);

                signedXMLCancelacion.KeyInfo = keyInfoCancelacion;
                signedXMLCancelacion.ComputeSignature();

                XmlElement xmlSig = signedXMLCancelacion.GetXml();
                xmlXMLParaSolicitudCancelacion.DocumentElement.AppendChild(xmlXMLParaSolicitudCancelacion.ImportNode(xmlSig, true));

                string xmlCancelacionString = xmlXMLParaSolicitudCancelacion.OuterXml;

                //FIN DE FIRMAR SOLICITUD CANCELACION

                Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServiceResponse cancelacionResponse = null;


                Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices CancelacionService = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices();
                CancelacionService.Timeout = _PACTimeout;
                CancelacionService.Proxy = myProxy;

                CancelacionService.Url = "http://203.0.113.67:81/CancelacionServicesNew/CancelacionServices.asmx";
                CancelacionService.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.AuthenticationHeader();
                CancelacionService.AuthenticationHeaderValue.UserName = "<PAC_TEST_USER>";
                CancelacionService.AuthenticationHeaderValue.Password = "<PAC_TEST_PASSWORD>";

                var xmlXMLParaCancelacion = System.Text.Encoding.UTF8.GetBytes(xmlCancelacionString);
                cancelacionResponse = CancelacionService.CancelaCFDIs(xmlXMLParaCancelacion);

                if (string.IsNullOrEmpty(cancelacionResponse.CodigoError))
                {
                    //Construimos el acuse de cancelacion
                    res.XmlAcuseSAT = cancelacionResponse.XmlAcuseSAT;
                }
                else //Hay error al cancelar
                {
                    res.CodigoError = cancelacionResponse.CodigoError;
                    res.Mensaje = cancelacionResponse.Mensaje;
                }
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception(string.Format("New Error al cancelar comprobante. EX: {0}. RFC: {1}", ex.Message, RFCEmisor), ex);
                else throw new Exception(string.Format("New Error al cancelar comprobante. EX: {0}. RFC: {1}", ex.InnerException.Message, RFCEmisor), ex.InnerException);
            }
            return res;
        }

        /// <summary>
        /// Esta función obtiene la relación de uno o más CFDIs por medio de su origen y este si es PAC NEW.
        /// Este método recibe datos para usar con un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="certificadoReceptor">Certificado de Sello Digital del receptor de la peticion; en el caso de Emisor de Comprobante, usar certificado del Emisor de Comprobante y no el del tipo Emisor del Componente</param>
        /// <param name="comprobanteTimbrado">Comprobante previamete timbrado.</param>
        /// <param name="UrlProxy">Url del servidor de proxy. Si no hay dejar en null.</param>
        /// <param name="PortProxy">Puerto del servidor de proxy. Si no hay dejar en cero.</param>
        /// <param name="userProxy">Nombre de usuario de autenticación del server proxy. Si no hay dejar en null</param>
        /// <param name="pwdProxy">Contraseña de autenticación del servidor proxy. Si no hay dejar en null</param>
        /// <returns>Regresa Res.exitoso de la consulta.</returns>
        public static CancelcionServiceResponse ConsultaCFDIRelacionadosNew(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoReceptor,
            Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return ConsultaCFDIRelacionadosNew(licencia, certificadoReceptor, comprobanteTimbrado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Esta función obtiene la relación de uno o más CFDIs por medio de su origen y este si es PAC NEW.
        /// Este método acepta datos del proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="certificadoReceptor">Certificado de Sello Digital del receptor de la peticion; en el caso de Emisor de Comprobante, usar certificado del Emisor de Comprobante y no el del tipo Emisor del Componente</param>
        /// <param name="comprobanteTimbrado">Comprobante previamete timbrado.</param>
        /// <param name="myProxy">Proxy de red. En null en caso de no necesitarlo.</param>
        /// <returns>Regresa Res.exitoso de la consulta.</returns>
        public static CancelcionServiceResponse ConsultaCFDIRelacionadosNew(
                                                    Dramerel.eFact.SDK.Comun.Licencia licencia,
                                                    Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoReceptor,
                                                    Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado,
                                                    WebProxy myProxy = null)
        {
            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            //Cancelar PAC
            //Asignar campos necesarios para el PAC
            CancelcionServiceResponse res = new CancelcionServiceResponse();
            string RFCReceptor = comprobanteTimbrado.Receptor.Rfc;
            string RfcPacEnviaSolicitud = string.Empty;
            string UUID = string.Empty;

            #endregion
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;

            try
            {
                //Deserializar el objeto para obtener el folio fiscal o UUID
                SDK4.CFDI.TimbreFiscalDigital timbre = SDK4.CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);
                UUID = timbre.UUID;

                RfcPacEnviaSolicitud = "ASE0209252Q1";

                //Construir la peticion para la consulta
                XmlDocument xmlXMLParaSolicitudPeticion = new XmlDocument();
                XmlDeclaration xmldecl = xmlXMLParaSolicitudPeticion.CreateXmlDeclaration("1.0", "utf-8", null);
                XmlElement xmlPeticion = xmlXMLParaSolicitudPeticion.CreateElement("", "PeticionConsultaRelacionados", "http://cancelacfd.sat.gob.mx");
                xmlXMLParaSolicitudPeticion.InsertBefore(xmldecl, xmlXMLParaSolicitudPeticion.DocumentElement);

                //Standard XML, XSD y XSI
                XmlAttribute xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("xmlns", "xsd", "http://www.w3.org/2000/xmlns/");
                xmlAtt1.InnerText = "http://www.w3.org/2001/XMLSchema";
                xmlPeticion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("xmlns", "xsi", "http://www.w3.org/2000/xmlns/");
                xmlAtt1.InnerText = "http://www.w3.org/2001/XMLSchema-instance";
                xmlPeticion.Attributes.Append(xmlAtt1);

                //Propiedades del nodo principal
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("RfcReceptor");
                xmlAtt1.Value = RFCReceptor;
                xmlPeticion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("RfcPacEnviaSolicitud");
                xmlAtt1.Value = RfcPacEnviaSolicitud;
                xmlPeticion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("Uuid");
                xmlAtt1.Value = UUID;
                xmlPeticion.Attributes.Append(xmlAtt1);

                xmlXMLParaSolicitudPeticion.AppendChild(xmlPeticion);

                #region "FirmarPeticionConsulta"

                string keyAsmString = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificadoReceptor.DataB);
                RSA keyAsm = RSA.Create();

                keyAsm.FromXmlString(keyAsmString);

                //And, create the signed xml
                SignedXml signedXMLPeticion = new SignedXml(xmlXMLParaSolicitudPeticion);
                signedXMLPeticion.SigningKey = keyAsm;

                Reference reference = new Reference();
                reference.Uri = "";

                XmlDsigEnvelopedSignatureTransform signTransform = new XmlDsigEnvelopedSignatureTransform();
                reference.AddTransform(signTransform);
                signedXMLPeticion.AddReference(reference);

                byte[] certBytePeticion = Convert.FromBase64String(certificadoReceptor.DataA);
                var x509CertPeticion = new System.Security.Cryptography.X509Certificates.X509Certificate(certBytePeticion);

                KeyInfo keyInfoPeticion = new KeyInfo();
                KeyInfoX509Data keyInfoDataPeticion = new KeyInfoX509Data();
                keyInfoDataPeticion.AddCertificate(x509CertPeticion);
                keyInfoDataPeticion.AddIssuerSerial(x509CertPeticion.Issuer, x509CertPeticion.GetSerialNumberString());
                keyInfoPeticion.AddClause(keyInfoDataPeticion);

                signedXMLPeticion.KeyInfo = keyInfoPeticion;
                signedXMLPeticion.ComputeSignature();

                XmlElement xmlSig = signedXMLPeticion.GetXml();
                xmlXMLParaSolicitudPeticion.DocumentElement.AppendChild(xmlXMLParaSolicitudPeticion.ImportNode(xmlSig, true));

                string xmlPeticionString = xmlXMLParaSolicitudPeticion.OuterXml;

                #endregion
                Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServiceResponse cancelacionResponse = null;


                Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices ConsultaService = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices();
                ConsultaService.Timeout = _PACTimeout;
                ConsultaService.Proxy = myProxy;

                ConsultaService.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                ConsultaService.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.AuthenticationHeader();
                ConsultaService.AuthenticationHeaderValue.UserName = "<PAC_TEST_USER>";
                ConsultaService.AuthenticationHeaderValue.Password = "<PAC_TEST_PASSWORD>";

                var xmlXMLParaPeticion = System.Text.Encoding.UTF8.GetBytes(xmlPeticionString);
                cancelacionResponse = ConsultaService.ConsultaRelacionados(xmlXMLParaPeticion);

                if (string.IsNullOrEmpty(cancelacionResponse.CodigoError))
                {
                    //Retornamos el XML con la respuesta del SAT
                    res.XmlAcuseSAT = cancelacionResponse.XmlAcuseSAT;
                }
                else //Hay error al cancelar
                {
                    res.CodigoError = cancelacionResponse.CodigoError;
                    res.Mensaje = cancelacionResponse.Mensaje;
                }


            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception(string.Format("New Error al Consultar CFDI relacionados. EX: {0}. RfcEmisor: {1}, RfcProvCertif: {2}, UUID: {3}",
                    ex.Message, RFCReceptor, RfcPacEnviaSolicitud, UUID), ex);
                else throw new Exception(string.Format("New Error al Consultar CFDI relacionados. EX: {0}. RfcEmisor: {1}, RfcProvCertif: {2}, UUID: {3}",
                    ex.InnerException.Message, RFCReceptor, RfcPacEnviaSolicitud, UUID), ex.InnerException);
            }

            return res;
        }

        /// <summary>
        /// Consulta los UUID con la cola de CFDIs cuya petición de Cancelación sea diferente a "Cancelado", estos si son PAC NEW.
        /// Este método recibe datos para usar con un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia válida proporcionada por Dramerel.</param>
        /// <param name="RFCReceptor">RFC del Receptor del comprobante.</param>
        /// <param name="UrlProxy">Url del servidor de proxy. Si no hay dejar en null.</param>
        /// <param name="PortProxy">Puerto del servidor de proxy. Si no hay dejar en cero.</param>
        /// <param name="userProxy">Nombre de usuario de autenticación del server proxy. Si no hay dejar en null</param>
        /// <param name="pwdProxy">Contraseña de autenticación del servidor proxy. Si no hay dejar en null</param>
        /// <returns>Regresa Res.exitoso de la consulta.</returns>
        public static CancelcionServiceResponse ConsultaPeticionesPendientesNew(Dramerel.eFact.SDK.Comun.Licencia licencia, string RFCReceptor,
             string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return ConsultaPeticionesPendientesNew(licencia, RFCReceptor, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Consulta los UUID con la cola de CFDIs cuya petición de Cancelación sea diferente a "Cancelado", estos si son PAC NEW.
        /// Este método acepta datos del proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia válida proporcionada por Dramerel.</param>
        /// <param name="RFCReceptor">RFC del Receptor del comprobante.</param>
        /// <param name="myProxy">Proxy de red. En null en caso de no necesitarlo.</param>
        /// <returns>Regresa Res.exitoso de la consulta.</returns>
        public static CancelcionServiceResponse ConsultaPeticionesPendientesNew(
                                                    Dramerel.eFact.SDK.Comun.Licencia licencia,
                                                    string RFCReceptor,
                                                    WebProxy myProxy = null)
        {
            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            //Cancelar PAC
            //Asignar campos necesarios para el PAC

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;

            Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServiceResponse cancelacionResponse = null;
            CancelcionServiceResponse res = new CancelcionServiceResponse();

            #endregion

            try
            {

                Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices ConsultaPendienteService = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices();
                ConsultaPendienteService.Timeout = _PACTimeout;
                ConsultaPendienteService.Proxy = myProxy;

                ConsultaPendienteService.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                ConsultaPendienteService.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.AuthenticationHeader();
                ConsultaPendienteService.AuthenticationHeaderValue.UserName = "<PAC_TEST_USER>";
                ConsultaPendienteService.AuthenticationHeaderValue.Password = "<PAC_TEST_PASSWORD>";

                cancelacionResponse = ConsultaPendienteService.PeticionesPendientes(RFCReceptor);

                if (string.IsNullOrEmpty(cancelacionResponse.CodigoError))
                {
                    //Retornamos el XML con la respuesta del SAT
                    res.XmlAcuseSAT = cancelacionResponse.XmlAcuseSAT;
                }
                else //Hay error al cancelar
                {
                    res.CodigoError = cancelacionResponse.CodigoError;
                    res.Mensaje = cancelacionResponse.Mensaje;
                }

            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception(string.Format("New Error al Consultar Peticiones Pendientes. EX: {0}. RfcReceptor: {1}", ex.Message, RFCReceptor), ex);
                else throw new Exception(string.Format("New Error al Consultar Peticiones Pendientes. EX: {0}. RfcReceptor: {1}", ex.InnerException.Message, RFCReceptor), ex.InnerException);
            }

            return res;
        }

        /// <summary>
        /// Esta función permite aceptar o rechazar una cancelación de un CFDI, a través de su RFC y su UUID y este si es PAC NEW.
        /// Este método recibe datos para usar con un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="certificadoReceptor">Certificado de Sello Digital del receptor de la peticion; en el caso de Emisor de Comprobante, usar certificado del Emisor de Comprobante y no el del tipo Emisor del Componente</param>
        /// <param name="comprobanteTimbrado">Comprobante previamete timbrado.</param>
        /// <param name="respuesta">1= ACEPTACION; 0= RECHAZO</param>
        /// <param name="UrlProxy">Url del servidor de proxy. Si no hay dejar en null.</param>
        /// <param name="PortProxy">Puerto del servidor de proxy. Si no hay dejar en cero.</param>
        /// <param name="userProxy">Nombre de usuario de autenticación del server proxy. Si no hay dejar en null</param>
        /// <param name="pwdProxy">Contraseña de autenticación del servidor proxy. Si no hay dejar en null</param>
        /// <returns>Regresa Res.exitoso de la cancelación.</returns>
        public static CancelcionServiceResponse AceptacionORechazoNew(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoReceptor,
            Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado, eFact.RespuestaSolicitud respuesta, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return AceptacionORechazoNew(licencia, certificadoReceptor, comprobanteTimbrado, respuesta, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Esta función permite aceptar o rechazar una cancelación de un CFDI, a través de su RFC y su UUID y este si es PAC NEW.
        /// Este método acepta datos de un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="certificadoReceptor">Certificado de Sello Digital del receptor de la peticion; en el caso de Emisor de Comprobante, usar certificado del Emisor de Comprobante y no el del tipo Emisor del Componente</param>
        /// <param name="comprobanteTimbrado">Comprobante previamete timbrado.</param>
        /// <param name="respuesta">1= ACEPTACION; 0= RECHAZO</param>
        /// <param name="myProxy">Proxy de red. En null en caso de no necesitarlo.</param>
        /// <returns>Regresa Res.exitoso de la cancelación.</returns>
        public static CancelcionServiceResponse AceptacionORechazoNew(
                                                    Dramerel.eFact.SDK.Comun.Licencia licencia,
                                                    Dramerel.eFact.SDK.Comun.CertificadoSelloDigital certificadoReceptor,
                                                    Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado,
                                                    eFact.RespuestaSolicitud respuesta,
                                                    WebProxy myProxy = null)
        {
            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            //Cancelar PAC
            //Asignar campos necesarios para el PAC
            CancelcionServiceResponse res = new CancelcionServiceResponse();
            string RFCReceptor = comprobanteTimbrado.Receptor.Rfc;
            string RfcPacEnviaSolicitud = string.Empty;
            string UUID = string.Empty;

            #endregion
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;

            try
            {
                //Deserializar el objeto para obtener el folio fiscal o UUID
                SDK4.CFDI.TimbreFiscalDigital timbre = SDK4.CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);
                UUID = timbre.UUID;

                RfcPacEnviaSolicitud = "ASE0209252Q1";

                //Construir la peticion para la consulta
                XmlDocument xmlXMLParaSolicitudPeticion = new XmlDocument();
                XmlDeclaration xmldecl = xmlXMLParaSolicitudPeticion.CreateXmlDeclaration("1.0", "utf-8", null);
                XmlElement xmlPeticion = xmlXMLParaSolicitudPeticion.CreateElement("", "SolicitudAceptacionRechazo", "http://cancelacfd.sat.gob.mx");
                xmlXMLParaSolicitudPeticion.InsertBefore(xmldecl, xmlXMLParaSolicitudPeticion.DocumentElement);

                //Standard XML, XSD y XSI
                XmlAttribute xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("xmlns", "xsd", "http://www.w3.org/2000/xmlns/");
                xmlAtt1.InnerText = "http://www.w3.org/2001/XMLSchema";
                xmlPeticion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("xmlns", "xsi", "http://www.w3.org/2000/xmlns/");
                xmlAtt1.InnerText = "http://www.w3.org/2001/XMLSchema-instance";
                xmlPeticion.Attributes.Append(xmlAtt1);

                //Propiedades del nodo principal
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("RfcPacEnviaSolicitud");
                xmlAtt1.Value = RfcPacEnviaSolicitud;
                xmlPeticion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("RfcReceptor");
                xmlAtt1.Value = RFCReceptor;
                xmlPeticion.Attributes.Append(xmlAtt1);
                xmlAtt1 = xmlXMLParaSolicitudPeticion.CreateAttribute("Fecha");
                xmlAtt1.Value = DateTime.Now.ToString("s");
                xmlPeticion.Attributes.Append(xmlAtt1);

                XmlElement xmlFolios = xmlXMLParaSolicitudPeticion.CreateElement("Folios", "http://cancelacfd.sat.gob.mx");

                XmlElement xmlUUID = xmlXMLParaSolicitudPeticion.CreateElement("UUID", "http://cancelacfd.sat.gob.mx");
                XmlElement xmlRespuesta = xmlXMLParaSolicitudPeticion.CreateElement("Respuesta", "http://cancelacfd.sat.gob.mx");


                xmlUUID.InnerText = UUID;
                xmlRespuesta.InnerText = respuesta.ToString();

                xmlFolios.AppendChild(xmlUUID);
                xmlFolios.AppendChild(xmlRespuesta);

                xmlPeticion.AppendChild(xmlFolios);

                xmlXMLParaSolicitudPeticion.AppendChild(xmlPeticion);


                #region "FirmarPeticionConsulta"
                //Decodificar llave privada del certificado
                string keyAsmString = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificadoReceptor.DataB);
                RSA keyAsm = RSA.Create();

                keyAsm.FromXmlString(keyAsmString);

                //And, create the signed xml
                SignedXml signedXMLPeticion = new SignedXml(xmlXMLParaSolicitudPeticion);
                signedXMLPeticion.SigningKey = keyAsm;

                Reference reference = new Reference();
                reference.Uri = "";

                XmlDsigEnvelopedSignatureTransform signTransform = new XmlDsigEnvelopedSignatureTransform();
                reference.AddTransform(signTransform);
                signedXMLPeticion.AddReference(reference);

                byte[] certBytePeticion = Convert.FromBase64String(certificadoReceptor.DataA);
                var x509CertPeticion = new System.Security.Cryptography.X509Certificates.X509Certificate(certBytePeticion);

                KeyInfo keyInfoPeticion = new KeyInfo();
                KeyInfoX509Data keyInfoDataPeticion = new KeyInfoX509Data();
                keyInfoDataPeticion.AddCertificate(x509CertPeticion);
                keyInfoDataPeticion.AddIssuerSerial(x509CertPeticion.Issuer, x509CertPeticion.GetSerialNumberString());
                keyInfoPeticion.AddClause(keyInfoDataPeticion);

                signedXMLPeticion.KeyInfo = keyInfoPeticion;
                signedXMLPeticion.ComputeSignature();

                XmlElement xmlSig = signedXMLPeticion.GetXml();
                xmlXMLParaSolicitudPeticion.DocumentElement.AppendChild(xmlXMLParaSolicitudPeticion.ImportNode(xmlSig, true));

                string xmlAceptacionString = xmlXMLParaSolicitudPeticion.OuterXml;

                #endregion

                Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServiceResponse cancelacionResponse = null;
                //Servicio PAC Nuevo PASSPROYECTO DE CANCELACION CFDI 3.3

                Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices AceptacionRechazoService = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices();
                AceptacionRechazoService.Timeout = _PACTimeout;
                AceptacionRechazoService.Proxy = myProxy;

                AceptacionRechazoService.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                AceptacionRechazoService.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.AuthenticationHeader();
                AceptacionRechazoService.AuthenticationHeaderValue.UserName = "<PAC_TEST_USER>";
                AceptacionRechazoService.AuthenticationHeaderValue.Password = "<PAC_TEST_PASSWORD>";

                var xmlXMLParaPeticion = System.Text.Encoding.UTF8.GetBytes(xmlAceptacionString);
                cancelacionResponse = AceptacionRechazoService.AceptacionRechazo(xmlXMLParaPeticion);
                if (string.IsNullOrEmpty(cancelacionResponse.CodigoError))
                {
                    //Retornamos el XML con la respuesta del SAT
                    res.XmlAcuseSAT = cancelacionResponse.XmlAcuseSAT;
                }
                else //Hay error al cancelar
                {
                    res.CodigoError = cancelacionResponse.CodigoError;
                    res.Mensaje = cancelacionResponse.Mensaje;
                }

            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception(string.Format("New Error al AceptacionRechazo. EX: {0}. RFCReceptor: {1}, RfcPacEnviaSolicitud: {2}, UUID: {3}",
                    ex.Message, RFCReceptor, RfcPacEnviaSolicitud, UUID), ex);
                else throw new Exception(string.Format("New Error al AceptacionRechazo. EX: {0}. RFCReceptor: {1}, RfcPacEnviaSolicitud: {2}, UUID: {3}",
                    ex.InnerException.Message, RFCReceptor, RfcPacEnviaSolicitud, UUID), ex.InnerException);
            }

            return res;
        }

        /// <summary>
        /// Este método consulta una vigencia del CFDi usando el WEBSERVICE del COFIDI y este si es PAC NEW.
        /// Con este método no se obtiene, el estatus del PAC.
        /// Este método recibe datos para usar con un proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="comprobanteTimbrado">Comprobante timbrado previamente</param>
        /// <returns>ConsultaServiceResponse con lo recibido por SAT.</returns>
        public static ConsultaServiceResponse ConsultaVigenciaNew(Dramerel.eFact.SDK.Comun.Licencia licencia, Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado,
            string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return ConsultaVigenciaNew(licencia, comprobanteTimbrado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }

        /// <summary>
        /// Este método consulta una vigencia del CFDi usando el WEBSERVICE del COFIDI y este si es PAC NEW.
        /// Con este método no se obtiene, el estatus del PAC.
        /// Este método acepta datos del proxy de red.
        /// </summary>
        /// <param name="licencia">Licencia Valida proporcionada por Dramerel.</param>
        /// <param name="comprobanteTimbrado">Comprobante timbrado previamente</param>
        /// <param name="myProxy">Proxy de red. En null en caso de no necesitarlo.</param>
        /// <returns>ConsultaServiceResponse con lo recibido por SAT.</returns>
        public static ConsultaServiceResponse ConsultaVigenciaNew(
                                                    Dramerel.eFact.SDK.Comun.Licencia licencia,
                                                    Dramerel.eFact.SDK4.CFDI.Comprobante comprobanteTimbrado,
                                                    WebProxy myProxy = null)
        {
            #region "Validar Licencia"

            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }
            #endregion
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;

            ConsultaServiceResponse cr = new ConsultaServiceResponse();
            try
            {
                //Extraemos el UUID del timbre
                SDK4.CFDI.TimbreFiscalDigital timbre = SDK4.CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);
                //Se llamará al WEBSERVICE del PROXYPAC
                Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.ConsultaVigenciaResp cva = null;

                var cancelarCFDs = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices();
                cancelarCFDs.Timeout = _PACTimeout;
                cancelarCFDs.Proxy = myProxy;

                cancelarCFDs.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                cancelarCFDs.AuthenticationHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.AuthenticationHeader();
                cancelarCFDs.AuthenticationHeaderValue.UserName = "<PAC_TEST_USER>";
                cancelarCFDs.AuthenticationHeaderValue.Password = "<PAC_TEST_PASSWORD>";

                cva = cancelarCFDs.ConsultaVigencia(
                                    comprobanteTimbrado.Emisor.Rfc,
                                    comprobanteTimbrado.Receptor.Rfc,
                                    comprobanteTimbrado.Total.ToString().Length > 25 ? decimal.Round(comprobanteTimbrado.Total, 6).ToString() : comprobanteTimbrado.Total.ToString("#0.######"),
                                    timbre.UUID);
                if (cva == null) throw new Exception("New Error ConsultaVigencia Acuse Nulo.");
                cr.CodigoError = cva.CodigoError;
                cr.Mensaje = cva.Mensaje;
                cr.CodigoEstatus = cva.CodigoEstatus;
                cr.Estado = cva.Estado;
                cr.EsCancelable = cva.EsCancelable;
                cr.EstatusCancelacion = cva.EstatusCancelacion;
                cr.intEstatus = cva.intEstatus;
                cr.FechaConsulta = cva.FechaConsulta;
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null) throw new Exception("New Error ConsultaVigencia. " + ex.Message + Environment.NewLine + ex.StackTrace, ex);
                else throw new Exception("New Error ConsultaVigencia. INNER:" + ex.InnerException.Message + Environment.NewLine + ex.InnerException.StackTrace, ex.InnerException);
            }

            return cr;
        }



        #endregion

        #region "Proxy"

        /// <summary>
        /// Construye el proxy de red a partir de sus datos. Si no hay Url regresa null.
        /// </summary>
        /// <param name="UrlProxy">Url del servidor de proxy.</param>
        /// <param name="PortProxy">Puerto del servidor de proxy.</param>
        /// <param name="userProxy">Nombre de usuario de autenticación del server proxy. Si no hay se usan las credenciales por defecto.</param>
        /// <param name="pwdProxy">Contraseña de autenticación del servidor proxy.</param>
        /// <returns>Proxy de red o null.</returns>
        private static WebProxy BuildProxy(string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            WebProxy myProxy = null;
            if (!string.IsNullOrEmpty(UrlProxy))
            {
                myProxy = new WebProxy(UrlProxy, PortProxy);
                if (!string.IsNullOrEmpty(userProxy))
                {
                    myProxy.Credentials = new NetworkCredential(userProxy, pwdProxy);
                    myProxy.UseDefaultCredentials = false;
                }
                else myProxy.UseDefaultCredentials = true;
            }
            return myProxy;
        }

        #endregion

        #region "Procedimientos Validador Local"

        /// <summary>
        /// Método que realiza la validación del Documento según los parámetros declarados.
        /// </summary>
        /// <param name="rutaXML"></param>
        /// <returns></returns>
        public static string ValidarComprobante(string rutaXML, Dramerel.eFact.SDK.Comun.Licencia licencia)
        {
            XmlDocument conte = null;
            string resultado = string.Empty;
            Dramerel.eFact.SDK.PAC.Ateb.Pruebas.ValidaCFD.Service1 ws = null;
            Dramerel.eFact.SDK.PAC.Ateb.ValidaCFD.Service1 ws2 = null;
            if (TestMode)
            {
                //Sevicios de Pruebas ATEB
                ws = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.ValidaCFD.Service1();
                ws.Url = "http://203.0.113.75:8012/wsvalidacfd/wsValidaCFD.asmx";
                ws.AuthenticationSoapHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.ValidaCFD.AuthenticationSoapHeader();
                ws.AuthenticationSoapHeaderValue.User = licencia.PACUsuario;
                ws.AuthenticationSoapHeaderValue.Password = licencia.PACContraseña;
            }
            else
            {

                ws2 = new Dramerel.eFact.SDK.PAC.Ateb.ValidaCFD.Service1();

                if (ValidaURL.Trim().Length > 0) ws2.Url = ValidaURL;
                else ws2.Url = "http://red.cofidi.com.mx:8090/wsValidaCFD/wsValidaCFD.asmx";
                

                ws2.AuthenticationSoapHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.ValidaCFD.AuthenticationSoapHeader();
                ws2.AuthenticationSoapHeaderValue.User = licencia.PACUsuario;
                ws2.AuthenticationSoapHeaderValue.Password = licencia.PACContraseña;

            }

            try
            {
                //inicializar variables
                conte = new XmlDocument();
                conte.XmlResolver = null;
                //cargamos contenido del xml
                conte.Load(rutaXML);
                //Codificamos a formato Utf8
                byte[] xmlCFDI = System.Text.Encoding.UTF8.GetBytes(conte.OuterXml);
                //Enviamos la cadena a que sea validada a traves del PAC

                if (TestMode)
                {
                    resultado = ws.validaCFD(xmlCFDI);

                }
                else
                {

                    resultado = ws2.validaCFD(xmlCFDI);

                }

            }//try
            catch (XmlException ex)
            {
                if (ex.InnerException != null) resultado = string.Format("Error {0}  Inner: {1}", ex.Message, ex.InnerException.Message);
                else resultado = "Error " + ex.Message;
            }

            return resultado;
        }//Fin procedimientos RevisaCFD
        #endregion
        #region "Validacion Web Service CFD"

        public static Dramerel.eFact.SDK.ServicioAdmonLicencia.ValidarLicenciaCFDResultado ValidarLicenciaValidacion(Dramerel.eFact.SDK.Comun.Licencia licencia, ref int validacionesDisponibles, ref int validacionesRealizadas, int numTotal)
        {
            Dramerel.eFact.SDK.ServicioAdmonLicencia.ValidarLicenciaCFDResultado resultado = new Dramerel.eFact.SDK.ServicioAdmonLicencia.ValidarLicenciaCFDResultado();
            Dramerel.eFact.SDK.ServicioAdmonLicencia.ServiceCFDValidator ws = new Dramerel.eFact.SDK.ServicioAdmonLicencia.ServiceCFDValidator();
            ws.Url = URLAzureDRAMERELServiceValidator;

            resultado = ws.ValidarLicenciaCFDSolicitud(numTotal, true, licencia.RFC, ConnectionString);

            validacionesDisponibles = resultado.NumDisponibles;
            validacionesRealizadas = resultado.NumRealizadas;

            return resultado;
        }

        public static Dramerel.eFact.SDK.ServicioAdmonLicencia.ActualizaLicenciaValidacionResultado ActualizaLicenciaValidacion(string rfc, int validacionesARealizar, int validacionesCorrectas, bool esValidacion)
        {
            Dramerel.eFact.SDK.ServicioAdmonLicencia.ActualizaLicenciaValidacionResultado resultado = new Dramerel.eFact.SDK.ServicioAdmonLicencia.ActualizaLicenciaValidacionResultado();
            Dramerel.eFact.SDK.ServicioAdmonLicencia.ServiceCFDValidator ws = new Dramerel.eFact.SDK.ServicioAdmonLicencia.ServiceCFDValidator();
            ws.Url = URLAzureDRAMERELServiceValidator;

            resultado = ws.ActualizaLicenciaValidacionSolicitud(rfc, validacionesARealizar, true, esValidacion, true, validacionesCorrectas, true, ConnectionString);

            return resultado;
        }

        public static bool InsertaRegistroValidacion(string rfc, string serie, int folio, string uuid)
        {
            bool guardado = false;
            Dramerel.eFact.SDK.ServicioAdmonLicencia.ServiceCFDValidator ws = new Dramerel.eFact.SDK.ServicioAdmonLicencia.ServiceCFDValidator();
            ws.Url = URLAzureDRAMERELServiceValidator;

            bool EnableNotifyUser = true;
            ws.InsertaRegistroValidacionSolicitud(rfc, serie, folio, true, uuid, ConnectionString, out guardado, out EnableNotifyUser);

            return guardado;
        }

        #endregion

        #region "Procedimientos Mail"

        /// <summary>
        /// Procedimiento que se encarga de enviar las estadisticas al correo configurado.
        /// </summary>
        /// <param name="Body">Cuerpo del Mensaje.</param>
        /// <param name="mailAttachmentPath">Path del Archivo.</param>
        /// <returns></returns>
        public static string SendLogMailInterno(string Body, string mailAttachmentPath, string nombreAttch = "")
        {

            MailMessage objEmail = BuildMessage("facturacion@empresa.example", "estadisticas@empresa.example", "Estadisticas de Validación CFD", Body, mailAttachmentPath, nombreAttch);
            SmtpClient objSMTP = new System.Net.Mail.SmtpClient("smtp.gmail.com", 587);
            //Pasar las credenciales correspondientes a la cuenta DRAMEREL
            objSMTP.Credentials = new System.Net.NetworkCredential("facturacion@empresa.example", "<SMTP_PASSWORD>");
            objSMTP.EnableSsl = true;
            objEmail.IsBodyHtml = true;

            try
            {
                objSMTP.Send(objEmail);
                return string.Empty;
            }
            catch (Exception ex)
            {
                if (ex.InnerException != null) return string.Format("Error al enviar MailInterno: Inner Ex: {0}. Ex: {1}", ex.InnerException, ex.Message);
                else return "Error al enviar MailInterno: " + ex.Message;
            }
        }

        /// <summary>
        /// Procedimiento que se encarga de enviar las estadisticas a un correo distinto a DRAMEREL.
        /// </summary>
        /// <param name="fromMail">Correo Emisor.</param>
        /// <param name="mailTo">Correo destinatario.</param>
        /// <param name="mailSubject">Asunto.</param>
        /// <param name="mailBody">Cuerpo del Mensaje.</param>
        /// <param name="mailAttachmentPath">Path del Archivo.</param>
        /// <param name="EnableSSL">True si el Server es seguro.</param>
        /// <returns></returns>
        public static string SendLogMailExterno(string fromMail, string mailTo, string mailSubject, string mailBody, string mailAttachmentPath, bool EnableSSL, string nombreAttch = "")
        {
            MailMessage objEmail = BuildMessage(fromMail, mailTo, mailSubject, mailBody, mailAttachmentPath, nombreAttch);
            SmtpClient objSMTP = new System.Net.Mail.SmtpClient(eFact.ServerMail, eFact.PuertoSMTP);
            //Enviar Mail Exchange
            objSMTP.Credentials = new System.Net.NetworkCredential(eFact.userIdMail, Dramerel.eFact.SDK.Comun.Licencia.Decrypt(eFact.PasswordMail));
            objSMTP.EnableSsl = EnableSSL;

            objEmail.IsBodyHtml = true;
            try
            {
                objSMTP.Send(objEmail);
                return string.Empty;
            }
            catch (Exception ex)
            {
                if (ex.InnerException != null) return string.Format("Error al enviar MailExterno: Inner Ex: {0}. Ex: {1}", ex.InnerException, ex.Message);
                else return "Error al enviar MailExterno: " + ex.Message;
            }
        }

        /// <summary>
        /// Procedimiento para construir el mensaje.
        /// </summary>
        /// <param name="mailFrom">Correo Emisor.</param>
        /// <param name="mailTo">Correo destinatario.</param>
        /// <param name="mailSubject">Asunto.</param>
        /// <param name="mailBody">Cuerpo del Mensaje.</param>
        /// <param name="mailAttachmentPath">Path del Archivo.</param>
        /// <returns></returns>
        internal static MailMessage BuildMessage(string mailFrom, string mailTo, string mailSubject, string mailBody, string mailAttachmentPath, string nombreAttch = "")
        {
            MailMessage objEmail = new MailMessage { From = new MailAddress(mailFrom) };

            string[] arrMailTo = mailTo.Split(';');
            foreach (string dest in arrMailTo)
            {
                if (!string.IsNullOrEmpty(dest))
                {
                    objEmail.To.Add(new MailAddress(dest));
                }
            }
            objEmail.Subject = mailSubject;
            objEmail.IsBodyHtml = true;
            if (!mailAttachmentPath.Equals(string.Empty))
            {
                Attachment attachment = new Attachment(mailAttachmentPath, "text/plain");
                if (nombreAttch != "") attachment.Name = nombreAttch;
                objEmail.Attachments.Add(attachment);
            }

            objEmail.Body = mailBody;

            return objEmail;
        }
        #endregion

        #region "Correos"
        /// <summary>
        /// Validar que un string tenga formato valido de email.
        /// </summary>
        /// <param name="email"></param>
        /// <returns></returns>
        public static bool validarEmail(string email)
        {
            bool rvalidarEmail = false;
            string check = @"\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*";
            string[] emails = email.Split(';');
            foreach (var elem in emails)
            {
                if (System.Text.RegularExpressions.Regex.IsMatch(elem, check))
                {
                    rvalidarEmail = true;
                }
                else
                {

                    return false;
                }
            }

            return rvalidarEmail;
        }
        #endregion   
        #region "Validacion Sello"
        /// <summary>
        /// Valida el sello en archivo de CFDI.
        /// </summary>
        /// <param name="comprobante">Comprobante del CFD</param>
        public static bool ValidarSello(SDK4.CFDI.Comprobante comprobante)
        {
            string certificado = comprobante.Certificado;
            string sello = comprobante.Sello;
            string cadenaOriginal = comprobante.CadenaOriginal;
            return ValidarSello(certificado, sello, cadenaOriginal);
        }
        /// <summary>
        /// Valida el sello en archivo de CFDI.
        /// </summary>
        /// <param name="fileName">Nombre del archivo CFDi.</param>
        public static bool ValidarSelloByFileName(string fileName)
        {
            var xmlFile = new System.Xml.XmlDocument();
            xmlFile.XmlResolver = null;
            xmlFile.Load(fileName);
            var elementRoot = xmlFile.DocumentElement;
            string certificado = elementRoot.Attributes["Certificado"].Value;
            string sello = elementRoot.Attributes["Sello"].Value;
            string cadenaOriginal = GenerarCadenaOriginal(xmlFile.InnerXml);
            xmlFile = null;
            return ValidarSello(certificado, sello, cadenaOriginal);
        }
        /// <summary>
        /// Valida el sello en un XML de CFDI.
        /// </summary>
        /// <param name="XmlString">Cadena XML de CFDI.</param>
        public static bool ValidarSelloByXML(string XmlString)
        {
            var xmlFile = new System.Xml.XmlDocument();
            xmlFile.XmlResolver = null;
            xmlFile.LoadXml(XmlString);
            var elementRoot = xmlFile.DocumentElement;
            string certificado = elementRoot.Attributes["Certificado"].Value;
            string sello = elementRoot.Attributes["Sello"].Value;
            string cadenaOriginal = GenerarCadenaOriginal(xmlFile.InnerXml);
            xmlFile = null;
            return ValidarSello(certificado, sello, cadenaOriginal);
        }

        private static bool ValidarSello(string certificado, string selloBase64, string cadenaOriginal)
        {
            //Convertir
            byte[] selloHash = Convert.FromBase64String(selloBase64);
            System.Security.Cryptography.X509Certificates.X509Certificate2 cert = new System.Security.Cryptography.X509Certificates.X509Certificate2(Convert.FromBase64String(certificado));
            System.Security.Cryptography.RSACryptoServiceProvider rsa = (System.Security.Cryptography.RSACryptoServiceProvider)cert.PublicKey.Key;
            System.Security.Cryptography.HashAlgorithm hash = null;
            byte[] hashValue = null;
            bool selloValido = false;

            hash = System.Security.Cryptography.SHA256.Create();
            hashValue = hash.ComputeHash(System.Text.Encoding.UTF8.GetBytes(cadenaOriginal));
            selloValido = rsa.VerifyHash(hashValue, System.Security.Cryptography.CryptoConfig.MapNameToOID("SHA256"), selloHash);
            return selloValido;
        }
        #endregion

        /// <summary>
        /// Respuesta a una solicitud de cancelación recibida.
        /// </summary>
        public enum RespuestaSolicitud : int
        {
            Aceptacion = 1,
            Rechazo = 0,
        }
    }
}

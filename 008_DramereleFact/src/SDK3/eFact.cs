/*
 * Wraps the life cycle of a CFDI 3.3 invoice in static methods. FirmarComprobante runs an XSLT
 * over the serialized comprobante to build the cadena original and seals it with the issuer's RSA
 * key. The Timbrar methods send that sealed XML to a PAC web service and attach the returned stamp
 * as a complemento. The cancellation, related-document, pending-request, acceptance and status
 * methods read the UUID back from that stamp and send XML-DSig-signed or plain requests to SOAP
 * services. Everything is static: TestMode and the license RFC pick test or production endpoints,
 * PACTimeout feeds most connector timeouts, and every PAC and SAT call rewrites the process-wide
 * ServicePointManager.SecurityProtocol. QR and barcode images, a remote validation service, mail
 * helpers and seal verification share the same class.
 */
using Dramerel.eFact.SDK.Comun;
using Dramerel.eFact.SDK.SAT.Pruebas.ConsultaCFDIService;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography;
using System.Reflection;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Xml;
using System.Xml.XPath;
using System.Xml.Xsl;
using System.Drawing.Text;
using PAC = Dramerel.eFact.SDK.PAC;
using CancelcionServiceResponse = Dramerel.eFact.SDK4.CancelcionServiceResponse;
using ConsultaServiceResponse = Dramerel.eFact.SDK4.ConsultaServiceResponse;

namespace Dramerel.eFact.SDK3
{
    #region Classes
    /// <summary>
    /// Holds only static members and an enum, so every setting below is shared by all callers and
    /// threads in the process, and a change made by one call, such as TestMode, is seen by the
    /// next.
    /// </summary>
    public class eFact
    {
        #region Variables

        /// <summary>
        /// Shared switch between test and production endpoints. It starts false and callers can set
        /// it through TestMode. The cancellation and query methods also set it to true when the
        /// license RFC is in the test list, and nothing in this class sets it back to false, so
        /// later calls in the same process stay on test endpoints.
        /// </summary>
        private static bool _testMode = false;

        /// <summary>
        /// Optional override for the production endpoint of ValidarComprobante. While it is empty
        /// or only whitespace, the built-in address is used instead.
        /// </summary>
        private static string _validaURL = String.Empty;

        /// <summary>
        /// Written by the getter of the validator URL property, which chooses the test or
        /// production address from TestMode every time it is read.
        /// </summary>
        private static string _URLAzureDRAMERELServiceValidator;
        //TimeOut del WebService del PAC
        private static int _PACTimeout = 100000;

        /// <summary>
        /// Connection string passed to the license validator service in encrypted form. It stays
        /// null until the validator URL getter has run, because that getter is the only code that
        /// assigns it.
        /// </summary>
        private static string _connectionString;
        /// <summary>
        /// SMTP host and port used by SendLogMailExterno; callers can replace both through
        /// ServerMail and PuertoSMTP before sending.
        /// </summary>
        private static string _serverSMTP = "mail.vendor.example";
        private static int _puertoSMTP = 587;

        /// <summary>
        /// Login name for the SMTP client built in SendLogMailExterno, exposed through userIdMail.
        /// </summary>
        private static string _userIdMail = "validador@vendor.example";
        private static string _mailFrom = "validador@vendor.example";
        /// <summary>
        /// Kept encrypted: SendLogMailExterno passes PasswordMail through Licencia.Decrypt before
        /// building the credential, so any value assigned through PasswordMail must already be the
        /// output of Licencia.Encrypt, or decryption will fail or yield the wrong password.
        /// </summary>
        private static string _passwordMail = Licencia.Encrypt("<smtp-password>");

        //Para Estadisticas
        private static string _toMail = "statistics@vendor.example";
        /// <summary>
        /// Default subject for statistics mail, exposed through SubjectMail.
        /// </summary>
        private static string _subjectMail = "Estadisticas de Validación CFD";
        private static string _bodyMail = string.Empty;
        /// <summary>
        /// Plain storage for the recipients, bodies and subjects of the general, valid, invalid and
        /// external statistics mails, each exposed through the matching property further down.
        /// </summary>
        private static string _toMailGeneral;
        private static string _toMailValidos;
        private static string _toMailInvalidos;
        private static string _toMailExternos;
        private static string _bodyMailGeneral;
        private static string _bodyMailValidos;
        private static string _bodyMailInvalidos;
        private static string _bodyMailExternosValidos;
        private static string _bodyMailExternosInvalidos;
        private static string _subjectMailGeneral;
        private static string _subjectMailValidos;
        private static string _subjectMailInvalidos;
        private static string _subjectMailExternosValidos;
        private static string _subjectMailExternosInvalidos;

        #endregion
        /// <summary>
        /// Returns true when the RFC, with hyphens removed, equals one of the fixed test RFCs,
        /// ignoring case under the invariant culture. The Timbrar, recovery, cancellation and query
        /// methods call it with the license RFC to switch to test endpoints and test credentials. A
        /// null argument throws NullReferenceException at the Replace call.
        /// </summary>
        public static bool ValidTestRFC(string customerRFC)
        {
            // The list is built again on every call and scanned in order, stopping at the first
            // match.
            foreach (string item in new List<string>
            {
              "CACX7605101P8",
              "CAÑF770131PA3",
              "FUNK671228PH6",
              "IAÑL750210963",
              "JUFA7608212V6",
              "KAHO641101B39",
              "KICR630120NX3",
              "LIÑI920228KS8",
              "MISC491214B86",
              "RAQÑ7701212M3",
              "WATM640917J45",
              "WERX631016S30",
              "XAMA620210DQ5",
              "XIQB891116QE4",
              "XOJI740919U48",
              "EKU9003173C9",
              "EWE1709045U0",
              "H&E951128469",
              "HAÑ930228SM9",
              "IIA040805DZ4",
              "IVD920810GU2",
              "IXS7607092R5",
              "JES900109Q90",
              "KIJ0906199R1",
              "L&O950913MSA",
              "OÑO120726RX3",
              "S&S051221SE2",
              "URE180429TM6",
              "XIA190128J61",
              "ZUÑ920208KL4"
            })
            {
                // Hyphens are stripped before comparing, so "AB-CD" is compared as "ABCD". Because
                // case is ignored, a lower-case entry of a listed RFC also matches. Letters such
                // as Ñ and & are compared as they stand.
                if (customerRFC.Replace("-", "").Equals(item, StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Public access to the shared test flag. Setting it affects every later call in the
        /// process, including the validator URL getter, which then also switches the connection
        /// string.
        /// </summary>
        public static bool TestMode
        {
            get { return _testMode; }
            set { _testMode = value; }
        }

        /// <summary>
        /// Override for the production validation endpoint. ValidarComprobante calls Trim on it, so
        /// it must not be set to null; an empty string restores the built-in address.
        /// </summary>
        public static string ValidaURL
        {
            get { return _validaURL; }
            set { _validaURL = value; }
        }

        /// <summary>
        /// Retorna la versión general del SDK.
        /// </summary>
        public static string VersionSDK()
        {
            // Returns the four-part assembly version, "major.minor.build.revision", which the
            // timbrado error messages embed so a reported failure shows which build produced it.
            return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
        }

        /// <summary>
        /// TimeOut (en milisegundos) del WebService del PAC.
        /// Default: 100000
        /// </summary>
        public static int PACTimeout
        {
            get { return _PACTimeout; }
            set { _PACTimeout = value; }
        }

        /// <summary>
        /// Seals a comprobante. It validates the license, works on a clone, sets the certificate
        /// number and the base64 certificate, tidies the tax node, builds the cadena original
        /// through the XSLT, and stores the base64 RSA/SHA-256 signature in Sello. The returned
        /// object is the clone, so TimbrarComprobante must receive this return value, not the
        /// argument.
        /// </summary>
        public static CFDI.Comprobante FirmarComprobante(Licencia licencia, CertificadoSelloDigital certificado, CFDI.Comprobante comprobante)
        {
            // The license is checked before anything else, so an invalid license throws before the
            // comprobante is touched.
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            #region Firmar Comprobante
            // All changes go to the value returned by Clone, and that object is what the method
            // returns.
            CFDI.Comprobante cfdi = comprobante.Clone();
            // The certificate number and certificate are set before the cadena original is
            // generated, because the transform reads the serialized XML and so sees only values
            // already present on the object.
            cfdi.NoCertificado = certificado.NumeroSerie;
            cfdi.Certificado = certificado.DataA;

            //Código de ajuste para CFDI Pagos y Retenciones
            if ((cfdi.TipoDeComprobante.Trim().Equals("T")) || (cfdi.TipoDeComprobante.Trim().Equals("P")) || (cfdi.TipoDeComprobante.Trim().Equals("N")))
            {
                // For types T, P and N, after trimming, the whole Impuestos node is dropped when
                // both lists are null, or when both are non-null and empty. A mixed case is kept:
                // Retenciones null with Traslados empty leaves Impuestos in place. A null
                // TipoDeComprobante throws at Trim.
                if (cfdi.Impuestos != null)
                {
                    if ((cfdi.Impuestos.Retenciones == null) && (cfdi.Impuestos.Traslados == null))
                        cfdi.Impuestos = null;
                    else if ((cfdi.Impuestos.Retenciones != null) && (cfdi.Impuestos.Traslados != null))
                        if ((cfdi.Impuestos.Retenciones.Count == 0) && (cfdi.Impuestos.Traslados.Count == 0))
                            cfdi.Impuestos = null;
                }
            }
            else
            {
                // For the other types Impuestos must not be null, or this line throws
                // NullReferenceException. An empty list is set to null here, while a non-empty one
                // is left as is.
                if (cfdi.Impuestos.Retenciones != null)
                    if (cfdi.Impuestos.Retenciones.Count == 0)
                        cfdi.Impuestos.Retenciones = null;
                if (cfdi.Impuestos.Traslados != null)
                    if (cfdi.Impuestos.Traslados.Count == 0)
                        cfdi.Impuestos.Traslados = null;
            }

            // The cadena original comes from the clone after the tax changes above, so the seal
            // covers exactly what will be serialized. Any exception from the transform propagates
            // to the caller unchanged.
            string cadenaOriginal = string.Empty;
            try { cadenaOriginal = GenerarCadenaOriginal(cfdi); }
            catch { throw; }

            // The seal is computed from the cadena and the encrypted private key held in DataB.
            // GeneraSelloSHA2 returns null instead of throwing when signing fails, so in that case
            // Sello ends up null.
            cfdi.Sello = GeneraSelloSHA2(cadenaOriginal, certificado.DataB);

            return cfdi;

            #endregion
        }
        /// <summary>
        /// Convenience overload: builds a WebProxy from host, port and optional credentials through
        /// BuildProxy, which returns null for an empty host, and delegates to the main overload.
        /// </summary>
        public static CFDI.Comprobante TimbrarComprobante(Licencia licencia, CFDI.Comprobante comprobanteFirmado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return TimbrarComprobante(licencia, comprobanteFirmado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Sends the sealed comprobante to the PAC stamping service and returns a clone carrying
        /// the returned stamp in its Complemento. Test host and fixed test credentials are used
        /// when the license RFC is a test RFC or TestMode is set; otherwise the production host and
        /// the license's PAC user and password. Every failure, including a PAC rejection, surfaces
        /// as an Exception whose message starts with the SDK version.
        /// </summary>
        public static CFDI.Comprobante TimbrarComprobante(Licencia licencia, CFDI.Comprobante comprobanteFirmado, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            #region Timbrar

            // The stamp is attached to this clone, while the request body below is serialized from
            // the argument itself.
            CFDI.Comprobante cfdi = comprobanteFirmado.Clone();

            try
            {
                PAC.Ateb.Timbrado3.Response result;
                PAC.Ateb.Timbrado3.ResponseHeader resHeader;

                // A new service proxy is created per call, so the proxy, timeout, URL and
                // credentials set on it affect only this request.
                PAC.Ateb.Timbrado3.wsTimbrado conector = new PAC.Ateb.Timbrado3.wsTimbrado();
                conector.AuthenticationHeaderValue = new PAC.Ateb.Timbrado3.AuthenticationHeader();

                //Proxy
                conector.Proxy = myProxy;

                //Timeout (en milisegundos)
                conector.Timeout = _PACTimeout;

                // SecurityProtocol is a process-wide setting of ServicePointManager, so this
                // assignment also applies to every other HTTPS connection opened afterwards in the
                // same process.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;

                // Unlike the cancellation methods, this branch reads the test RFC list without
                // setting TestMode, so stamping with a test license does not switch later calls.
                if (ValidTestRFC(licencia.RFC) || TestMode)
                {
                    conector.Url = "https://develop.timbrado.com.mx/wsTimbrado.asmx";
                    conector.AuthenticationHeaderValue.UserName = "<usuario-pruebas-pac>";
                    conector.AuthenticationHeaderValue.Password = "<password-pruebas-pac>";
                    // The signed comprobante is sent as UTF-8 bytes of its XML serialization.
                    byte[] data = System.Text.Encoding.UTF8.GetBytes(comprobanteFirmado.Serialize(false));
                    // The response header arrives in ResponseHeaderValue after the call, so it is
                    // read right after GeneraTimbre and never before.
                    result = conector.GeneraTimbre(data);
                    resHeader = conector.ResponseHeaderValue;
                }
                else
                {
                    conector.Url = "https://cfdi33.timbrado.com.mx/wsTimbrado.asmx";
                    conector.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    conector.AuthenticationHeaderValue.Password = licencia.PACContraseña;

                    byte[] data = System.Text.Encoding.UTF8.GetBytes(comprobanteFirmado.Serialize(false));
                    result = conector.GeneraTimbre(data);
                    resHeader = conector.ResponseHeaderValue;
                }

                // A missing header counts as a failure even if a result came back. The message
                // includes the decoded error and the raw Timbre text when they exist, so the
                // caller can see what the PAC sent.
                if (resHeader == null)
                {
                    string errorPACRequest = string.Empty;
                    if (result == null || result.Error == null)
                        errorPACRequest = String.Format("Servicio Timbrado ATEB. PACHeaders=NULL; PACServiceResult=NULL");
                    else
                        errorPACRequest = String.Format("Servicio Timbrado ATEB. PACHeaders=NULL; PACServiceResult={0}; PACServiceResultTimbre={1}"
                            , DigestResponseErrorPAC(result.Error), result.Timbre);
                    throw new Exception(errorPACRequest);
                }

                // Status 1 is the only value treated as success; any other value goes to the else
                // branch and throws.
                if (resHeader.Estatus.Equals(1))
                {
                    XmlDocument resultDocXml = new XmlDocument();
                    // Timbre must be well-formed XML, or LoadXml throws XmlException, which the
                    // catch below wraps.
                    resultDocXml.LoadXml(result.Timbre);
                    if (cfdi.Complemento == null) cfdi.Complemento = new CFDI.ComprobanteComplemento();
                    // The stamp's root element is added to Complemento.Any; a Complemento is
                    // created first when the clone has none.
                    cfdi.Complemento.Any.Add(resultDocXml.DocumentElement);
                }
                else
                {
                    // A rejection is reported with all header fields and, when present, the error
                    // code, description and each verification error.
                    if (result == null || result.Error == null)
                        throw new Exception(String.Format("Servicio Timbrado ATEB. PACHeaders:{0}; PACServiceError:NULL", DigestHeaderResponsePAC(resHeader)));
                    else
                        throw new Exception(String.Format("Servicio Timbrado ATEB. PACHeaders:{0}; PACServiceError:{1}"
                            , DigestHeaderResponsePAC(resHeader), DigestResponseErrorPAC(result.Error)));
                }
            }
            catch (Exception ex)
            {
                // Every exception from the try lands here, including those thrown above. With no
                // inner exception the message gets the prefix and "EX:" and the original becomes
                // the cause. With one, the inner message is used and the inner exception becomes
                // the cause, so the exception in between is dropped from the chain.
                if (ex.InnerException == null)
                    throw new Exception("SDK " + VersionSDK() + " Error al generar timbre. EX:" + ex.Message, ex);
                else
                    throw new Exception("SDK " + VersionSDK() + " Error al generar timbre. INNEREX:" + ex.InnerException.Message, ex.InnerException);
            }

            // Reached only on success, since every failure path above throws.
            return cfdi;

            #endregion
        }
        /// <summary>
        /// Regresa un string separado por renglones con la info de error en el PAC
        /// </summary>
        private static String DigestHeaderResponsePAC(PAC.Ateb.Timbrado3.ResponseHeader _resHeader)
        {

            // Formats the eight header fields as " name:value" lines joined by
            // Environment.NewLine, in a fixed order: trackId, RequestDateTime, IPCaller,
            // ClienteId, Estatus, ID, Detail and Ambiente. The header must not be null; callers
            // only pass a header after checking it.
            String Info = " trackId:{0}" + Environment.NewLine +
            " RequestDateTime:{1}" + Environment.NewLine +
            " IPCaller:{2}" + Environment.NewLine +
            " ClienteId:{3}" + Environment.NewLine +
            " Estatus:{4}" + Environment.NewLine +
            " ID:{5}" + Environment.NewLine +
            " Detail:{6}" + Environment.NewLine +
            " Ambiente:{7}";
            return String.Format(Info,
                    _resHeader.trackId, _resHeader.RequestDateTime, _resHeader.IPCaller, _resHeader.ClienteId,
                    _resHeader.Estatus, _resHeader.ID, _resHeader.Detail, _resHeader.Ambiente);

        }
        /// <summary>
        /// Recibe un objeto de Respuesta del servicio del PAC y regresa un string con la información de error
        /// </summary>
        private static String DigestResponseErrorPAC(PAC.Ateb.Timbrado3.ResponseError _resError)
        {

            // Verification errors are collected as one line each, every line starting with a new
            // line. Example: two entries give "\n Codigo=a Descripcion=b\n Codigo=c
            // Descripcion=d", which is placed after " ErroresVerificacion=". With a null list,
            // only the top-level code and description are returned.
            String _errVerificacion = string.Empty;
            if (_resError.ErroresVerificacion != null)
            {
                foreach (PAC.Ateb.Timbrado3.VerificationError _vError in _resError.ErroresVerificacion)
                {
                    _errVerificacion += String.Format(Environment.NewLine + " Codigo={0} Descripcion={1}", _vError.Codigo, _vError.Descripcion);
                }
                return String.Format(" Codigo={0} Descripcion={1}" + Environment.NewLine + " ErroresVerificacion={2}",
                                      _resError.Codigo, _resError.Descripcion, _errVerificacion);
            }
            else
            {
                return String.Format(" Codigo={0} Descripcion={1}",
                                     _resError.Codigo, _resError.Descripcion);
            }
        }

        /// <summary>
        /// Convenience overload that builds the proxy with BuildProxy and delegates to the main
        /// recovery overload.
        /// </summary>
        public static CFDI.Comprobante CFDIRecoveryComprobante(Licencia licencia, CFDI.Comprobante comprobanteFirmado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return CFDIRecoveryComprobante(licencia, comprobanteFirmado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Mirrors TimbrarComprobante step for step, but against the wsTimbradoRec service path and
        /// its GeneraTimbreRec call. On status 1 the returned stamp is attached to a clone. Any
        /// other status, or a missing header, throws with a recovery-specific message.
        /// </summary>
        public static CFDI.Comprobante CFDIRecoveryComprobante(Licencia licencia, CFDI.Comprobante comprobanteFirmado, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            #region Timbrar

            // The result is attached to this clone, while the request is serialized from the
            // argument.
            CFDI.Comprobante cfdi = comprobanteFirmado.Clone();

            try
            {
                PAC.Ateb.CFDIRecupera3.Response result;
                PAC.Ateb.CFDIRecupera3.ResponseHeader resHeader;

                PAC.Ateb.CFDIRecupera3.wsTimbradoRec conector = new PAC.Ateb.CFDIRecupera3.wsTimbradoRec();
                conector.AuthenticationHeaderValue = new PAC.Ateb.CFDIRecupera3.AuthenticationHeader();

                //Proxy
                conector.Proxy = myProxy;

                //Timeout (en milisegundos)
                conector.Timeout = _PACTimeout;

                // Process-wide protocol setting, as in TimbrarComprobante.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;

                // The test host is chosen from the RFC list or TestMode without changing TestMode.
                if (ValidTestRFC(licencia.RFC) || TestMode)
                {
                    conector.Url = "https://develop.timbrado.com.mx/wsTimbradoRec.asmx";
                    conector.AuthenticationHeaderValue.UserName = "<usuario-pruebas-pac>";
                    conector.AuthenticationHeaderValue.Password = "<password-pruebas-pac>";
                    byte[] data = System.Text.Encoding.UTF8.GetBytes(comprobanteFirmado.Serialize(false));
                    result = conector.GeneraTimbreRec(data);
                    resHeader = conector.ResponseHeaderValue;
                }
                else
                {
                    conector.Url = "https://cfdi33.timbrado.com.mx/wsTimbradoRec.asmx";
                    conector.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    conector.AuthenticationHeaderValue.Password = licencia.PACContraseña;

                    byte[] data = System.Text.Encoding.UTF8.GetBytes(comprobanteFirmado.Serialize(false));
                    result = conector.GeneraTimbreRec(data);
                    resHeader = conector.ResponseHeaderValue;
                }

                // A missing header is treated as failure; the error detail uses the recovery
                // service's own types, hence the separate digest helpers.
                if (resHeader == null)
                {
                    string errorPACRequest = string.Empty;
                    if (result == null || result.Error == null)
                        errorPACRequest = String.Format("Servicio Recuperacion ATEB. PACHeaders=NULL; PACServiceResult=NULL");
                    else
                        errorPACRequest = String.Format("Servicio Recuperacion ATEB. PACHeaders=NULL; PACServiceResult={0}; PACServiceResultTimbre={1}"
                            , DigestResponseErrorPACCFDIRecovery(result.Error), result.Timbre);
                    throw new Exception(errorPACRequest);
                }

                // Only status 1 counts as success; the returned Timbre is parsed and its root
                // element added to the complemento.
                if (resHeader.Estatus.Equals(1))
                {
                    XmlDocument resultDocXml = new XmlDocument();
                    resultDocXml.LoadXml(result.Timbre);
                    if (cfdi.Complemento == null) cfdi.Complemento = new CFDI.ComprobanteComplemento();
                    cfdi.Complemento.Any.Add(resultDocXml.DocumentElement);
                }
                else
                {
                    if (result == null || result.Error == null)
                        throw new Exception(String.Format("Servicio Recuperacion ATEB. PACHeaders:{0}; PACServiceError:NULL", DigestHeaderResponsePACCFDIRecovery(resHeader)));
                    else
                        throw new Exception(String.Format("Servicio Recuperacion ATEB. PACHeaders:{0}; PACServiceError:{1}"
                            , DigestHeaderResponsePACCFDIRecovery(resHeader), DigestResponseErrorPACCFDIRecovery(result.Error)));
                }
            }
            catch (Exception ex)
            {
                // Same wrapping rule as in TimbrarComprobante: the inner exception's message and
                // object are used when there is one, otherwise the caught exception itself.
                if (ex.InnerException == null)
                    throw new Exception("SDK " + VersionSDK() + " Error en recuperacion timbre. Ex:" + ex.Message, ex);
                else
                    throw new Exception("SDK " + VersionSDK() + " Error en recuperacion timbre. INNER:" + ex.InnerException.Message, ex.InnerException);
            }

            return cfdi;

            #endregion
        }

        /// <summary>
        /// Regresa un string separado por renglones con la info de error en el PAC
        /// </summary>
        private static String DigestHeaderResponsePACCFDIRecovery(PAC.Ateb.CFDIRecupera3.ResponseHeader _resHeader)
        {

            String Info = " trackId:{0}" + Environment.NewLine +
            " RequestDateTime:{1}" + Environment.NewLine +
            " IPCaller:{2}" + Environment.NewLine +
            " ClienteId:{3}" + Environment.NewLine +
            " Estatus:{4}" + Environment.NewLine +
            " ID:{5}" + Environment.NewLine +
            " Detail:{6}" + Environment.NewLine +
            " Ambiente:{7}";
            return String.Format(Info,
                    _resHeader.trackId, _resHeader.RequestDateTime, _resHeader.IPCaller, _resHeader.ClienteId,
                    _resHeader.Estatus, _resHeader.ID, _resHeader.Detail, _resHeader.Ambiente);

        }

        /// <summary>
        /// Recibe un objeto de Respuesta del servicio del PAC y regresa un string con la información de error
        /// </summary>
        private static String DigestResponseErrorPACCFDIRecovery(PAC.Ateb.CFDIRecupera3.ResponseError _resError)
        {

            // Builds the same text layout as DigestResponseErrorPAC from the recovery service's
            // error type, with one line per verification error when the list is present.
            String _errVerificacion = string.Empty;
            if (_resError.ErroresVerificacion != null)
            {
                foreach (PAC.Ateb.CFDIRecupera3.VerificationError _vError in _resError.ErroresVerificacion)
                {
                    _errVerificacion += String.Format(Environment.NewLine + " Codigo={0} Descripcion={1}", _vError.Codigo, _vError.Descripcion);
                }
                return String.Format(" Codigo={0} Descripcion={1}" + Environment.NewLine + " ErroresVerificacion={2}",
                                      _resError.Codigo, _resError.Descripcion, _errVerificacion);
            }
            else
            {
                return String.Format(" Codigo={0} Descripcion={1}",
                                     _resError.Codigo, _resError.Descripcion);
            }
        }

        /// <summary>
        /// Convenience overload that builds the proxy with BuildProxy and forwards the substitution
        /// folio and reason.
        /// </summary>
        public static string CancelarComprobante(Licencia licencia, CertificadoSelloDigital certificado, CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy, string folioSustitucion, string motivo)
        {
            return CancelarComprobante(licencia, certificado, comprobanteTimbrado, folioSustitucion, motivo, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Cancels a stamped comprobante by sending a signed Cancelacion document and returns a
        /// string instead of throwing for PAC-level results: the raw response on status 201, or a
        /// readable error prefix followed by the raw response. Input errors and transport failures
        /// throw, with the issuer RFC in the message. Callers must inspect the returned text to
        /// know whether the cancellation succeeded.
        /// </summary>
        public static string CancelarComprobante(Licencia licencia, CertificadoSelloDigital certificado, CFDI.Comprobante comprobanteTimbrado, string folioSustitucion, string motivo, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            string reVal = string.Empty;
            // Read before the try so the RFC can be added to the error message even when a later
            // step fails; a null Emisor throws here, outside the wrapper.
            string rfcEmisor = comprobanteTimbrado.Emisor.Rfc;

            // Sets the shared flag for a test license, and it stays set for later calls in the
            // process.
            if (ValidTestRFC(licencia.RFC))
            {
                TestMode = true;
            }

            #region Solicitud

            try
            {
                // The reason code is required for every cancellation.
                if (String.IsNullOrEmpty(motivo))
                {
                    throw new Exception("El Motivo debe ser obligatorio.");
                }

                // For reason "01" a substitution folio is required. Example: motivo "01" with an
                // empty folioSustitucion throws; motivo "02" with no folio passes.
                if ((!String.IsNullOrEmpty(motivo)) && (motivo.Equals("01")) && (String.IsNullOrEmpty(folioSustitucion)))
                {
                    throw new Exception("Para Motivo 01, el Folio de Sustitucion es Obligatorio.");
                }

                // The UUID is read from the stamp in the comprobante, so the argument must be the
                // stamped output of a Timbrar method.
                CFDI.TimbreFiscalDigital cfdiTimbrado = CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);
                // Trailing spaces are ignored in this check, so a substitution folio equal to the
                // comprobante's own UUID plus trailing blanks is still rejected.
                if (!String.IsNullOrEmpty(folioSustitucion) && cfdiTimbrado.UUID.TrimEnd() == folioSustitucion.TrimEnd())
                {
                    throw new Exception("El UUID: " + cfdiTimbrado.UUID + " debe ser diferente al Folio de Sustitucion: " + folioSustitucion);
                }

                // The declaration is inserted before a null DocumentElement, which for an empty
                // document just adds it as the first child. The root is appended later, after its
                // children are built, so the declaration stays ahead of it.
                XmlDocument docCancelar = new XmlDocument();
                XmlDeclaration decl = docCancelar.CreateXmlDeclaration("1.0", "utf-8", null);
                XmlElement rootCancelar = docCancelar.CreateElement("", "Cancelacion", "http://cancelacfd.sat.gob.mx");
                docCancelar.InsertBefore(decl, docCancelar.DocumentElement);

                // The xsd and xsi prefixes are declared as attributes in the xmlns namespace so
                // they appear on the root element.
                XmlAttribute attrCancelarXsd = docCancelar.CreateAttribute("xmlns", "xsd", "http://www.w3.org/2000/xmlns/");
                attrCancelarXsd.InnerText = "http://www.w3.org/2001/XMLSchema";
                rootCancelar.Attributes.Append(attrCancelarXsd);

                XmlAttribute attrCancelarXsi = docCancelar.CreateAttribute("xmlns", "xsi", "http://www.w3.org/2000/xmlns/");
                attrCancelarXsi.InnerText = "http://www.w3.org/2001/XMLSchema-instance";
                rootCancelar.Attributes.Append(attrCancelarXsi);

                XmlAttribute attrRfc = docCancelar.CreateAttribute("RfcEmisor");
                attrRfc.Value = rfcEmisor;
                rootCancelar.Attributes.Append(attrRfc);

                // The "s" pattern writes local time as yyyy-MM-ddTHH:mm:ss with no offset or
                // fraction.
                XmlAttribute attrFecha = docCancelar.CreateAttribute("Fecha");
                attrFecha.Value = DateTime.Now.ToString("s");
                rootCancelar.Attributes.Append(attrFecha);

                XmlElement elmFolios = docCancelar.CreateElement("Folios", "http://cancelacfd.sat.gob.mx");

                XmlElement elmFolio = docCancelar.CreateElement("Folio", "http://cancelacfd.sat.gob.mx");

                // FolioSustitucion is written only when provided; Motivo and UUID are always
                // written on the Folio element.
                if (!String.IsNullOrEmpty(folioSustitucion))
                {
                    XmlAttribute attrFolioSust = docCancelar.CreateAttribute("FolioSustitucion");
                    attrFolioSust.InnerText = folioSustitucion;
                    elmFolio.Attributes.Append(attrFolioSust);
                }

                XmlAttribute attrFolioMotivo = docCancelar.CreateAttribute("Motivo");
                attrFolioMotivo.InnerText = motivo;
                elmFolio.Attributes.Append(attrFolioMotivo);

                XmlAttribute attrUUID = docCancelar.CreateAttribute("UUID");
                attrUUID.InnerText = cfdiTimbrado.UUID;
                elmFolio.Attributes.Append(attrUUID);

                elmFolios.AppendChild(elmFolio);

                rootCancelar.AppendChild(elmFolios);

                docCancelar.AppendChild(rootCancelar);

                // DataB holds the encrypted private key; after decryption it must be an RSA key in
                // XML format, since FromXmlString is used to load it.
                string rsaPemPrivateKey = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificado.DataB);
                RSA rsaCertificate = RSA.Create();
                rsaCertificate.FromXmlString(rsaPemPrivateKey);
                SignedXml signedXml = new SignedXml(docCancelar);
                signedXml.SigningKey = rsaCertificate;

                // An empty Uri references the whole document, and the enveloped-signature
                // transform leaves the Signature element out of the digest, so the signature can
                // be placed inside the document it signs.
                Reference refSignXml = new Reference();
                refSignXml.Uri = "";
                XmlDsigEnvelopedSignatureTransform t = new XmlDsigEnvelopedSignatureTransform();
                refSignXml.AddTransform(t);
                signedXml.AddReference(refSignXml);

                // DataA is the base64 DER certificate; KeyInfo carries both the certificate and
                // its issuer name plus serial number.
                byte[] decImagen = Convert.FromBase64String(certificado.DataA);
                X509Certificate x509Certificate = new X509Certificate(decImagen);
                KeyInfo dataKeyInfo = new KeyInfo();
                KeyInfoX509Data xdata = new KeyInfoX509Data();
                xdata.AddCertificate(x509Certificate);
                xdata.AddIssuerSerial(x509Certificate.Issuer, x509Certificate.GetSerialNumberString());
                dataKeyInfo.AddClause(xdata);
                signedXml.KeyInfo = dataKeyInfo;

                // The signature must be computed after the document is complete, because any
                // change to it afterwards would invalidate the digest.
                signedXml.ComputeSignature();

                XmlElement xmlDigitalSignature = signedXml.GetXml();
                // The Signature element is imported into this document and appended as the last
                // child of the root.
                docCancelar.DocumentElement.AppendChild(docCancelar.ImportNode(xmlDigitalSignature, true));
                var requestCancelar = docCancelar.OuterXml;

                var urlCancelacionAteb = @"https://cfdi.timbrado.com.mx/cancelacfdi/WS_Cancela.asmx";
                var urlCancelacionTimbAteb = @"https://test.timbrado.com.mx/cancelacfdi/WS_Cancela.asmx";

                // Both connectors below set Timeout to -1, which waits without limit instead of
                // using PACTimeout.
                string cancelResult = string.Empty;
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
                // The test branch depends on TestMode alone, which the RFC check above may already
                // have set.
                if (TestMode)
                {
                    PAC.Ateb.Pruebas.Cancelacion.CancelaService pruebasConector = new PAC.Ateb.Pruebas.Cancelacion.CancelaService();
                    pruebasConector.Url = urlCancelacionTimbAteb;
                    pruebasConector.AuthenticationHeaderValue = new PAC.Ateb.Pruebas.Cancelacion.AuthenticationHeader();
                    pruebasConector.AuthenticationHeaderValue.UserName = "<usuario-pruebas-cancelacion>";
                    pruebasConector.AuthenticationHeaderValue.Password = "<password-pruebas-cancelacion>";

                    //Timeout (en milisegundos)
                    pruebasConector.Timeout = -1;

                    //Proxy
                    pruebasConector.Proxy = myProxy;

                    byte[] data = System.Text.Encoding.UTF8.GetBytes(requestCancelar);
                    cancelResult = pruebasConector.CancelaCFDIs(data);
                }
                else
                {
                    PAC.Ateb.Cancelacion.CancelaService atebConector = new PAC.Ateb.Cancelacion.CancelaService();
                    atebConector.Url = urlCancelacionAteb;
                    atebConector.AuthenticationHeaderValue = new PAC.Ateb.Cancelacion.AuthenticationHeader();
                    atebConector.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    atebConector.AuthenticationHeaderValue.Password = licencia.PACContraseña;

                    //Timeout (en milisegundos)
                    atebConector.Timeout = -1;

                    //Proxy
                    atebConector.Proxy = myProxy;

                    byte[] data = System.Text.Encoding.UTF8.GetBytes(requestCancelar);
                    cancelResult = atebConector.CancelaCFDIs(data);
                }
                // The raw response is kept as the return value unless one of the cases below
                // replaces it.
                reVal = cancelResult;
                // Reads the three characters after the 13-character "<EstatusUUID>" tag. If the
                // tag is absent, IndexOf returns -1 and the characters at offsets 12 to 14 are
                // read instead, and a response shorter than 15 characters makes Substring throw,
                // which the catch wraps.
                string cancelError = cancelResult.Substring(cancelResult.IndexOf("<EstatusUUID>") + 13, 3);
                switch (cancelError)
                {
                    // 201 leaves reVal as the raw response, which is how callers can tell success
                    // apart from the prefixed error texts.
                    case "201":
                        break;
                    case "202":
                        reVal = "Error 202 al cancelar comprobante. PAC: UUID Previamente Cancelado.\n" + cancelResult;
                        break;
                    case "203":
                        reVal = "Error 203 al cancelar comprobante. PAC: UUID No corresponde al Emisor.\n" + cancelResult;
                        break;
                    case "204":
                        reVal = "Error 204 al cancelar comprobante. PAC: UUID No aplicable para cancelación.\n" + cancelResult;
                        break;
                    case "205":
                        reVal = "Error 205 al cancelar comprobante. PAC: UUID No existe.\n" + cancelResult;
                        break;
                    case "206":
                        reVal = "Error 206 al cancelar comprobante. PAC: UUID no corresponde a un CFDI del Sector Primario.\n" + cancelResult;
                        break;
                    // Any other code looks for a CodEstatus attribute. Its 12-character prefix,
                    // CodEstatus=" with its quote, is skipped and the next three characters are
                    // matched against the known codes. An unknown code leaves errorPAC empty, and
                    // the raw response is still appended.
                    default:
                        string errorPAC = string.Empty;
                        if (cancelResult.Contains("CodEstatus=\""))
                        {
                            cancelError = cancelResult.Substring(cancelResult.IndexOf("CodEstatus=\"") + 12, 3);
                            switch (cancelError)
                            {
                                case "301": errorPAC = "XML mal formado - Codigo 301"; break;
                                case "302": errorPAC = "Sello mal formado o inválido - Codigo 302"; break;
                                case "303": errorPAC = "Sello no corresponde al emisor - Codigo 303"; break;
                                case "304": errorPAC = "Certificado revocado o caduco - Codigo 304"; break;
                                case "305": errorPAC = "Certificado inválido - Codigo 305"; break;
                                case "310": errorPAC = "Uso de certificado de FIEL inválid - Codigo 310"; break;
                            }
                        }
                        reVal = "Error al cancelar comprobante. " + errorPAC + " \nPAC UNKNOWN:" + cancelResult;
                        break;
                }

            }
            catch (Exception ex)
            {
                // The issuer RFC read before the try is appended to every wrapped error, and the
                // inner exception replaces the caught one when it exists.
                if (ex.InnerException == null)
                    throw new Exception("Error al cancelar comprobante. " + ex.Message + " RFC:" + rfcEmisor, ex);
                else
                    throw new Exception("Error al cancelar comprobante. INNER:" + ex.InnerException.Message + " RFC:" + rfcEmisor, ex.InnerException);
            }
            return reVal;

            #endregion
        }

        /// <summary>
        /// Writes the verification QR for a stamped comprobante to a file in the chosen format.
        /// </summary>
        public static void GenerarQC(CFDI.Comprobante comprobante, string rutaArchivo, FormatoQR formatoQR)
        {
            SaveQR(GetQRData(comprobante), rutaArchivo, formatoQR);
        }

        /// <summary>
        /// Returns the verification QR as a Bitmap; the caller owns it and should dispose it.
        /// </summary>
        public static System.Drawing.Bitmap GenerarQC(CFDI.Comprobante comprobante)
        {
            return GetQRCodeEncoder(GetQRData(comprobante));
        }

        /// <summary>
        /// Builds the verification URL from the stamp UUID, issuer and receiver RFCs, total and the
        /// last eight characters of Sello. A Sello shorter than eight characters makes Substring
        /// throw, and a comprobante without a stamp fails in Deserialize.
        /// </summary>
        private static string GetQRData(CFDI.Comprobante comprobante)
        {
            var timbreFiscalDigital = CFDI.TimbreFiscalDigital.Deserialize(comprobante);
            // Total rule: if its default text is longer than 25 characters it is rounded to 6
            // decimals. Example: 0.1234567890123456789012345 has 27 characters and becomes
            // "0.123457". Otherwise "#0.######" drops trailing zeros and keeps at least one
            // integer digit: 1160.00 gives "1160" and 0.50 gives "0.5".
            string qrData = string.Format("https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx?&id={0}&re={1}&rr={2}&tt={3}&fe={4}",
                timbreFiscalDigital.UUID, comprobante.Emisor.Rfc, comprobante.Receptor.Rfc, (comprobante.Total.ToString().Length > 25) ? Decimal.Round(comprobante.Total, 6).ToString() : comprobante.Total.ToString("#0.######"), comprobante.Sello.Substring(comprobante.Sello.Length - 8, 8));
            return qrData;
        }

        /// <summary>
        /// Renders the QR and saves it in the requested format; a FormatoQR value other than these
        /// three writes no file, and the image is disposed in either case.
        /// </summary>
        private static void SaveQR(string qrData, string rutaArchivo, FormatoQR formatoQR)
        {
            Image _QR = GetQRCodeEncoder(qrData);

            switch (formatoQR)
            {
                case FormatoQR.JPG:
                    _QR.Save(rutaArchivo, System.Drawing.Imaging.ImageFormat.Jpeg);
                    break;
                case FormatoQR.PNG:
                    _QR.Save(rutaArchivo, System.Drawing.Imaging.ImageFormat.Png);
                    break;
                case FormatoQR.BMP:
                    _QR.Save(rutaArchivo, System.Drawing.Imaging.ImageFormat.Bmp);
                    break;
            }

            _QR.Dispose();
            _QR = null;
        }
        /// <summary>
        /// The QR settings are byte mode for the URL text, 8 pixels per module, error correction
        /// level M and version 0, which the encoder treats as automatic sizing. Black modules are
        /// drawn on white, and the text is encoded as UTF-8.
        /// </summary>
        private static Bitmap GetQRCodeEncoder(string qrData)
        {
            ThoughtWorks.QRCode.Codec.QRCodeEncoder _QR = new ThoughtWorks.QRCode.Codec.QRCodeEncoder();
            _QR.QRCodeEncodeMode = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ENCODE_MODE.BYTE;
            _QR.QRCodeScale = 8;
            _QR.QRCodeErrorCorrect = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.M;
            _QR.QRCodeVersion = 0;
            _QR.QRCodeBackgroundColor = System.Drawing.Color.White;
            _QR.QRCodeForegroundColor = System.Drawing.Color.Black;
            return _QR.Encode(qrData, Encoding.UTF8);
        }

        /// <summary>
        /// Serializes the comprobante and runs the cadena original transform. Any failure is
        /// wrapped once more with the same message, so the original exception sits two levels down
        /// in InnerException.
        /// </summary>
        internal static string GenerarCadenaOriginal(CFDI.Comprobante comprobante)
        {
            try
            {
                string docXml = comprobante.Serialize(false);
                return GenerarCadenaOriginalCore(docXml);
            }
            catch (Exception ex)
            {
                throw new Exception("Ocurrió un error al generar la cadena original.", ex);
            }
        }
        /// <summary>
        /// Runs the transform on raw XML text, used by the seal checks on files and strings; errors
        /// come back with a single wrapper from the core method.
        /// </summary>
        internal static string GenerarCadenaOriginal(string XmlString)
        {
            return GenerarCadenaOriginalCore(XmlString);
        }
        /// <summary>
        /// Applies the embedded CFDI 3.3 cadena original XSLT to the XML text and then normalizes
        /// the separators with removeSpaces. The stylesheet is loaded and compiled on every call.
        /// </summary>
        private static string GenerarCadenaOriginalCore(string XMLPage)
        {
            string XMLCadenaOrignal = string.Empty;
            string XSLToCadOriginal;

            try
            {
                // The stylesheet comes from the assembly resources, so it is always the 3.3
                // transform whatever version the input declares.
                XSLToCadOriginal = Dramerel.eFact.SDK.Properties.Resources.cadenaoriginal_3_3;

                TextReader txtReadPage = new StringReader(XMLPage);
                XmlTextReader XMLReadPage = new XmlTextReader(txtReadPage);
                XPathDocument myXPathDocument = new XPathDocument(XMLReadPage);
                TextReader tr = new StringReader(XSLToCadOriginal);
                XmlTextReader reader = new XmlTextReader(tr);
                XslCompiledTransform xsl = new System.Xml.Xsl.XslCompiledTransform();

                xsl.Load(reader);
                StringBuilder htmlBuilder = new StringBuilder();
                TextWriter writer = new StringWriter(htmlBuilder);

                // The transform runs without arguments and writes its text output into
                // htmlBuilder.
                xsl.Transform(myXPathDocument, null, writer);

                XMLCadenaOrignal = htmlBuilder.ToString();
                // Surrounding whitespace and CRLF pairs are removed before removeSpaces, so line
                // breaks emitted by the stylesheet do not become part of a field.
                XMLCadenaOrignal = removeSpaces(XMLCadenaOrignal.Trim().Replace("\r\n", ""));
            }
            catch (Exception ex)
            {
                throw new Exception("Ocurrió un error al generar la cadena original.", ex);
            }

            return XMLCadenaOrignal;
        }

        /// <summary>
        /// Rebuilds a pipe-separated cadena as "||" + each trimmed, non-blank field + "|" + a final
        /// "|". Example: "||3.3| A |100||" splits into "3.3", " A " and "100" and becomes
        /// "||3.3|A|100||". Empty fields between pipes are lost, except inside the protected
        /// segment handled first.
        /// </summary>
        internal static string removeSpaces(string cadena)
        {
            // Protects the text after the first "|||" up to and including the next "||" by turning
            // its pipes into &#124; so the split keeps them. Example: "||A|||B||" becomes
            // "||A|&#124;&#124;B&#124;&#124;", and the last Replace turns it into "||A|||B||||".
            // If no "||" follows, only one character is protected.
            if (cadena.Contains("|||"))
            {
                string edited = cadena.Substring(cadena.IndexOf("|||") + 3);
                edited = edited.Substring(0, edited.IndexOf("||") + 2);
                cadena = cadena.Replace("|||" + edited, "|&#124;&#124;" + edited.Replace("|", "&#124;"));
            }
            // The result always starts with "||", even when every field is blank.
            string returnString = "||";
            string[] cadWords = cadena.Split(new string[] { "|" }, StringSplitOptions.RemoveEmptyEntries);
            foreach (string cadWord in cadWords)
            {
                if (cadWord.Trim() != "")
                {
                    returnString += cadWord.Trim() + "|";
                }
            }
            // The closing "|" joins the last field's "|", giving the "||" terminator; the escaped
            // pipes are restored only after the split.
            returnString = returnString.Trim() + "|";
            return returnString.Replace("&#124;", "|");
        }

        /// <summary>
        /// Signs the cadena original: it hashes the UTF-8 bytes with SHA-256, loads the decrypted
        /// XML RSA key, creates a PKCS#1 v1.5 signature and returns it as base64. Any failure, from
        /// decryption to signing, returns null instead of throwing.
        /// </summary>
        private static string GeneraSelloSHA2(string cadenaOriginal, string certificadoDataB)
        {
            try
            {
                Byte[] sha256bytes;

                RSACryptoServiceProvider rsaClavePrivada = new RSACryptoServiceProvider();
                RSAPKCS1SignatureFormatter signFormatter;

                // DataB is stored encrypted and must decrypt to an RSA key in XML format for
                // FromXmlString below.
                string strClavePrivadaDecryptada = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificadoDataB);

                UTF8Encoding ByteConverter = new UTF8Encoding();
                // The digest covers the cadena exactly as given, so any difference in spacing or
                // separators produces a different seal.
                sha256bytes = SHA256.Create().ComputeHash(ByteConverter.GetBytes(cadenaOriginal));

                var cadena = System.Text.Encoding.UTF8.GetString(sha256bytes);

                rsaClavePrivada.FromXmlString(strClavePrivadaDecryptada);
                signFormatter = new RSAPKCS1SignatureFormatter(rsaClavePrivada);
                // The formatter must be told the hash is SHA-256 so it embeds the matching
                // algorithm identifier in the PKCS#1 signature.
                signFormatter.SetHashAlgorithm("SHA256");
                return System.Convert.ToBase64String(signFormatter.CreateSignature(sha256bytes));
            }
            catch
            {
                // A null return ends up in Sello through FirmarComprobante without any exception
                // being raised.
                return null;
            }
        }

        /// <summary>
        /// Renders data as a Code 39 barcode PNG and returns it base64-encoded. The width is 35
        /// pixels per input character and the height 50. An empty string gives a zero-width bitmap,
        /// whose constructor throws ArgumentException.
        /// </summary>
        public static string GetBarcode(string data)
        {
            // The first candidate path is three folders above the current directory plus a
            // project-relative Resources folder, which only resolves when the process runs from a
            // build output tree.
            var fontPath = Path.Combine(Path.GetDirectoryName(Path
                    .GetDirectoryName(Path.GetDirectoryName(Directory.GetCurrentDirectory()))),
                "Dramerel.eFact.SDK\\Resources\\Code39.ttf");
            // Otherwise the font is taken from a Resources folder beside the assembly, located
            // through CodeBase turned into a local path.
            if (!File.Exists(fontPath)) fontPath = Path.Combine(Path.GetDirectoryName(new Uri(typeof(eFact).Assembly.CodeBase).LocalPath), "Resources", "Code39.ttf");

            string base64String = string.Empty;
            System.Drawing.Text.PrivateFontCollection pfc = new PrivateFontCollection();
            pfc.AddFontFile(fontPath);
            // The first family loaded from the font file is used, then passed through
            // FuentePrivada.Familia, whose result replaces it.
            FontFamily ff = pfc.Families[0];
            ff = Dramerel.eFact.SDK.Utilerias.FuentePrivada.Familia(fontPath, ff);

            // The bitmap is filled white first so the PNG has an opaque background behind the
            // bars.
            using (Bitmap bitmap = new System.Drawing.Bitmap(data.Length * 35, 50))
            {
                using (Graphics graphics = Graphics.FromImage(bitmap))
                {
                    Font font = new Font(ff, 30);
                    PointF point = new PointF(2f, 2f);
                    SolidBrush blackBrush = new SolidBrush(Color.Black);
                    SolidBrush whiteBrush = new SolidBrush(Color.White);
                    graphics.FillRectangle(whiteBrush, 0, 0, bitmap.Width, bitmap.Height);
                    // Code 39 needs an asterisk as start and stop character, so the text is
                    // wrapped in them before drawing at 30 points from a 2-pixel offset.
                    graphics.DrawString("*" + data + "*", font, blackBrush, point);
                }

                using (MemoryStream ms = new MemoryStream())
                {
                    // Encoded as PNG into memory and returned as base64 text, so the caller never
                    // receives the Bitmap.
                    bitmap.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                    base64String = Convert.ToBase64String(ms.ToArray());
                }
            }

            return base64String;
        }

        /// <summary>
        /// Convenience overload that builds the proxy with BuildProxy and forwards the substitution
        /// folio and reason.
        /// </summary>
        public static CancelcionServiceResponse SolicitudCancelacion(Licencia licencia, CertificadoSelloDigital certificadoEmisor, CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy, string folioSustitucion, string motivo)
        {
            return SolicitudCancelacion(licencia, certificadoEmisor, comprobanteTimbrado, folioSustitucion, motivo, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Sends the same signed Cancelacion document as CancelarComprobante, with the same checks
        /// on reason and substitution folio, to the cancellation services endpoint. It returns a
        /// structured response: XmlAcuseSAT on success, or CodigoError and Mensaje when the service
        /// reports an error. Transport and input failures throw with the issuer RFC appended.
        /// </summary>
        public static CancelcionServiceResponse SolicitudCancelacion(Licencia licencia, CertificadoSelloDigital certificadoEmisor, CFDI.Comprobante comprobanteTimbrado, string folioSustitucion, string motivo, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            CancelcionServiceResponse csr = new CancelcionServiceResponse();

            string rfcEmisor = comprobanteTimbrado.Emisor.Rfc;

            // Sets the shared test flag for a test license, which then also governs later calls.
            if (ValidTestRFC(licencia.RFC))
            {
                TestMode = true;
            }

            #region CFDI Relacionados

            try
            {
                // The reason is required, and reason "01" additionally requires a substitution
                // folio, as in CancelarComprobante.
                if (String.IsNullOrEmpty(motivo))
                {
                    throw new Exception("El Motivo debe ser obligatorio.");
                }

                if ((!String.IsNullOrEmpty(motivo)) && (motivo.Equals("01")) && (String.IsNullOrEmpty(folioSustitucion)))
                {
                    throw new Exception("Para Motivo 01, el Folio de Sustitucion es Obligatorio.");
                }

                CFDI.TimbreFiscalDigital cfdiTimbrado = CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);
                // The substitution folio must differ from the comprobante's own UUID, ignoring
                // trailing spaces.
                if (!String.IsNullOrEmpty(folioSustitucion) && cfdiTimbrado.UUID.TrimEnd() == folioSustitucion.TrimEnd())
                {
                    throw new Exception("El UUID: " + cfdiTimbrado.UUID + " debe ser diferente al Folio de Sustitucion: " + folioSustitucion);
                }

                // Builds the Cancelacion root in the SAT cancellation namespace with RfcEmisor,
                // Fecha and one Folio element, in the same layout as CancelarComprobante.
                XmlDocument docCancelar = new XmlDocument();
                XmlDeclaration decl = docCancelar.CreateXmlDeclaration("1.0", "utf-8", null);
                XmlElement rootCancelar = docCancelar.CreateElement("", "Cancelacion", "http://cancelacfd.sat.gob.mx");
                docCancelar.InsertBefore(decl, docCancelar.DocumentElement);

                XmlAttribute attrCancelarXsd = docCancelar.CreateAttribute("xmlns", "xsd", "http://www.w3.org/2000/xmlns/");
                attrCancelarXsd.InnerText = "http://www.w3.org/2001/XMLSchema";
                rootCancelar.Attributes.Append(attrCancelarXsd);

                XmlAttribute attrCancelarXsi = docCancelar.CreateAttribute("xmlns", "xsi", "http://www.w3.org/2000/xmlns/");
                attrCancelarXsi.InnerText = "http://www.w3.org/2001/XMLSchema-instance";
                rootCancelar.Attributes.Append(attrCancelarXsi);

                XmlAttribute attrRfc = docCancelar.CreateAttribute("RfcEmisor");
                attrRfc.Value = rfcEmisor;
                rootCancelar.Attributes.Append(attrRfc);

                XmlAttribute attrFecha = docCancelar.CreateAttribute("Fecha");
                // Local time in sortable form without offset.
                attrFecha.Value = DateTime.Now.ToString("s");
                rootCancelar.Attributes.Append(attrFecha);

                XmlElement elmFolios = docCancelar.CreateElement("Folios", "http://cancelacfd.sat.gob.mx");

                XmlElement elmFolio = docCancelar.CreateElement("Folio", "http://cancelacfd.sat.gob.mx");

                // FolioSustitucion is added only when given; Motivo and UUID are always present.
                if (!String.IsNullOrEmpty(folioSustitucion))
                {
                    XmlAttribute attrFolioSust = docCancelar.CreateAttribute("FolioSustitucion");
                    attrFolioSust.InnerText = folioSustitucion;
                    elmFolio.Attributes.Append(attrFolioSust);
                }

                XmlAttribute attrFolioMotivo = docCancelar.CreateAttribute("Motivo");
                attrFolioMotivo.InnerText = motivo;
                elmFolio.Attributes.Append(attrFolioMotivo);

                XmlAttribute attrUUID = docCancelar.CreateAttribute("UUID");
                attrUUID.InnerText = cfdiTimbrado.UUID;
                elmFolio.Attributes.Append(attrUUID);

                elmFolios.AppendChild(elmFolio);

                rootCancelar.AppendChild(elmFolios);

                docCancelar.AppendChild(rootCancelar);

                // The issuer's certificate signs the request: DataB decrypts to the XML RSA key
                // and DataA holds the base64 certificate for KeyInfo.
                string rsaPemPrivateKey = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificadoEmisor.DataB);
                RSA rsaCertificate = RSA.Create();
                rsaCertificate.FromXmlString(rsaPemPrivateKey);
                SignedXml signedXml = new SignedXml(docCancelar);
                signedXml.SigningKey = rsaCertificate;

                // An enveloped signature over the whole document, so the Signature element can sit
                // inside the root without changing the digest.
                Reference refSignXml = new Reference();
                refSignXml.Uri = "";
                XmlDsigEnvelopedSignatureTransform t = new XmlDsigEnvelopedSignatureTransform();
                refSignXml.AddTransform(t);
                signedXml.AddReference(refSignXml);

                byte[] decImagen = Convert.FromBase64String(certificadoEmisor.DataA);
                X509Certificate x509Certificate = new X509Certificate(decImagen);
                KeyInfo dataKeyInfo = new KeyInfo();
                KeyInfoX509Data xdata = new KeyInfoX509Data();
                xdata.AddCertificate(x509Certificate);
                xdata.AddIssuerSerial(x509Certificate.Issuer, x509Certificate.GetSerialNumberString());
                dataKeyInfo.AddClause(xdata);
                signedXml.KeyInfo = dataKeyInfo;

                signedXml.ComputeSignature();

                XmlElement xmlDigitalSignature = signedXml.GetXml();
                // The signature is appended only after ComputeSignature, as the last child of the
                // root.
                docCancelar.DocumentElement.AppendChild(docCancelar.ImportNode(xmlDigitalSignature, true));
                var requestCancelar = docCancelar.OuterXml;

                var urlCancelacionAteb = @"https://cfdi.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                var urlCancelacionTimbAteb = @"https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";

                Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServiceResponse response = null;
                PAC.Ateb.CancelacionServices.CancelacionServices conector = new PAC.Ateb.CancelacionServices.CancelacionServices();
                // Unlike CancelarComprobante, this connector uses the shared PACTimeout rather
                // than an unlimited wait.
                conector.Timeout = _PACTimeout;
                conector.Proxy = myProxy;
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
                // TestMode picks the test host and fixed test credentials; otherwise the
                // production host and the license's PAC user and password.
                if (TestMode)
                {
                    conector.Url = urlCancelacionTimbAteb;
                    conector.AuthenticationHeaderValue = new PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    conector.AuthenticationHeaderValue.UserName = "<usuario-pruebas-pac>";
                    conector.AuthenticationHeaderValue.Password = "<password-pruebas-pac>";
                }
                else
                {
                    conector.Url = urlCancelacionAteb;
                    conector.AuthenticationHeaderValue = new PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    conector.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    conector.AuthenticationHeaderValue.Password = licencia.PACContraseña;
                }
                byte[] data = System.Text.Encoding.UTF8.GetBytes(requestCancelar);
                response = conector.CancelaCFDIs(data);

                // An empty CodigoError means success and only the acknowledgement XML is copied;
                // otherwise only the code and message are copied, so the caller checks CodigoError
                // first.
                if (String.IsNullOrEmpty(response.CodigoError))
                {
                    csr.XmlAcuseSAT = response.XmlAcuseSAT;
                }
                else
                {
                    csr.CodigoError = response.CodigoError;
                    csr.Mensaje = response.Mensaje;
                }
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null)
                    throw new Exception(String.Format("Error al cancelar comprobante. EX: {0}. RFC: {1}", ex.Message, rfcEmisor), ex);
                else
                    throw new Exception(String.Format("Error al cancelar comprobante. EX: {0}. RFC: {1}", ex.InnerException.Message, rfcEmisor), ex.InnerException);
            }
            return csr;

            #endregion
        }
        /// <summary>
        /// Convenience overload that builds the proxy with BuildProxy and delegates.
        /// </summary>
        public static CancelcionServiceResponse ConsultaCFDIRelacionados(Licencia licencia, CertificadoSelloDigital certificadoReceptor, CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return ConsultaCFDIRelacionados(licencia, certificadoReceptor, comprobanteTimbrado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Asks the cancellation services which documents are related to the stamped comprobante.
        /// The request carries the receiver RFC, a fixed RfcPacEnviaSolicitud value and the UUID,
        /// and is signed with the receiver's certificate rather than the issuer's. The result is
        /// mapped like SolicitudCancelacion.
        /// </summary>
        public static CancelcionServiceResponse ConsultaCFDIRelacionados(Licencia licencia, CertificadoSelloDigital certificadoReceptor, CFDI.Comprobante comprobanteTimbrado, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            CancelcionServiceResponse csr = new CancelcionServiceResponse();

            // Read before the try so it can appear in the error message; the message labels it
            // RfcEmisor although it holds the receiver RFC.
            string rfcReceptor = comprobanteTimbrado.Receptor.Rfc;

            // Declared outside the try with empty defaults so the catch can report whichever
            // values were reached before the failure.
            string rfcPacEnviaSolicitud = string.Empty;
            string uuid = string.Empty;

            // Sets the shared test flag for a test license.
            if (ValidTestRFC(licencia.RFC))
            {
                TestMode = true;
            }

            #region CFDI Relacionados

            try
            {
                // The UUID comes from the stamp, so the argument must be a stamped comprobante.
                var objCFDIComplemento = CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);
                uuid = objCFDIComplemento.UUID;
                rfcPacEnviaSolicitud = @"ASE0209252Q1";

                XmlDocument docPeticionCFDIRelacionado = new XmlDocument();
                XmlDeclaration decl = docPeticionCFDIRelacionado.CreateXmlDeclaration("1.0", "utf-8", null);
                // PeticionConsultaRelacionados carries its data only as attributes on the root,
                // with no child elements before the signature.
                XmlElement rootPeticionConsultaRelacionados = docPeticionCFDIRelacionado.CreateElement("", "PeticionConsultaRelacionados", "http://cancelacfd.sat.gob.mx");
                docPeticionCFDIRelacionado.InsertBefore(decl, docPeticionCFDIRelacionado.DocumentElement);

                XmlAttribute attrCancelarXsd = docPeticionCFDIRelacionado.CreateAttribute("xmlns", "xsd", "http://www.w3.org/2000/xmlns/");
                attrCancelarXsd.InnerText = "http://www.w3.org/2001/XMLSchema";
                rootPeticionConsultaRelacionados.Attributes.Append(attrCancelarXsd);

                XmlAttribute attrCancelarXsi = docPeticionCFDIRelacionado.CreateAttribute("xmlns", "xsi", "http://www.w3.org/2000/xmlns/");
                attrCancelarXsi.InnerText = "http://www.w3.org/2001/XMLSchema-instance";
                rootPeticionConsultaRelacionados.Attributes.Append(attrCancelarXsi);

                XmlAttribute attrrrfcReceptor = docPeticionCFDIRelacionado.CreateAttribute("RfcReceptor");
                attrrrfcReceptor.Value = rfcReceptor;
                rootPeticionConsultaRelacionados.Attributes.Append(attrrrfcReceptor);

                XmlAttribute attrrfcPacEnviaSolicitud = docPeticionCFDIRelacionado.CreateAttribute("RfcPacEnviaSolicitud");
                attrrfcPacEnviaSolicitud.Value = rfcPacEnviaSolicitud;
                rootPeticionConsultaRelacionados.Attributes.Append(attrrfcPacEnviaSolicitud);

                XmlAttribute attrUuid = docPeticionCFDIRelacionado.CreateAttribute("Uuid");
                attrUuid.Value = uuid;
                rootPeticionConsultaRelacionados.Attributes.Append(attrUuid);

                docPeticionCFDIRelacionado.AppendChild(rootPeticionConsultaRelacionados);

                // The key and certificate come from certificadoReceptor, so the caller must pass
                // the receiver's CSD, not the issuer's.
                string rsaPemPrivateKey = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificadoReceptor.DataB);
                RSA rsaCertificate = RSA.Create();
                rsaCertificate.FromXmlString(rsaPemPrivateKey);
                SignedXml signedXml = new SignedXml(docPeticionCFDIRelacionado);
                signedXml.SigningKey = rsaCertificate;

                // Whole-document reference with the enveloped transform, as in the cancellation
                // request.
                Reference refSignXml = new Reference();
                refSignXml.Uri = "";
                XmlDsigEnvelopedSignatureTransform t = new XmlDsigEnvelopedSignatureTransform();
                refSignXml.AddTransform(t);
                signedXml.AddReference(refSignXml);

                byte[] decImagen = Convert.FromBase64String(certificadoReceptor.DataA);
                X509Certificate x509Certificate = new X509Certificate(decImagen);
                KeyInfo dataKeyInfo = new KeyInfo();
                KeyInfoX509Data xdata = new KeyInfoX509Data();
                xdata.AddCertificate(x509Certificate);
                xdata.AddIssuerSerial(x509Certificate.Issuer, x509Certificate.GetSerialNumberString());
                dataKeyInfo.AddClause(xdata);
                signedXml.KeyInfo = dataKeyInfo;

                signedXml.ComputeSignature();

                XmlElement xmlDigitalSignature = signedXml.GetXml();
                // The Signature is appended to the root after it is computed.
                docPeticionCFDIRelacionado.DocumentElement.AppendChild(docPeticionCFDIRelacionado.ImportNode(xmlDigitalSignature, true));
                var requestCFDIRelacionado = docPeticionCFDIRelacionado.OuterXml;

                Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServiceResponse response = null;
                PAC.Ateb.CancelacionServices.CancelacionServices conector = new PAC.Ateb.CancelacionServices.CancelacionServices();
                conector.Timeout = _PACTimeout;
                conector.Proxy = myProxy;
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
                if (TestMode)
                {
                    conector.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    conector.AuthenticationHeaderValue = new PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    conector.AuthenticationHeaderValue.UserName = "<usuario-pruebas-pac>";
                    conector.AuthenticationHeaderValue.Password = "<password-pruebas-pac>";
                }
                else
                {
                    conector.Url = "https://cfdi.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    conector.AuthenticationHeaderValue = new PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    conector.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    conector.AuthenticationHeaderValue.Password = licencia.PACContraseña;
                }
                byte[] data = System.Text.Encoding.UTF8.GetBytes(requestCFDIRelacionado);
                // Sent as UTF-8 bytes of the signed XML to the ConsultaRelacionados operation.
                response = conector.ConsultaRelacionados(data);

                // Success copies only the acknowledgement XML; an error copies only the code and
                // message.
                if (String.IsNullOrEmpty(response.CodigoError))
                {
                    csr.XmlAcuseSAT = response.XmlAcuseSAT;
                }
                else
                {
                    csr.CodigoError = response.CodigoError;
                    csr.Mensaje = response.Mensaje;
                }

            }
            catch (Exception ex)
            {
                if (ex.InnerException == null)
                    throw new Exception(String.Format("Error al Consultar CFDI relacionados. EX: {0}. RfcEmisor: {1}, RfcProvCertif: {2}, UUID: {3}", ex.Message, rfcReceptor, rfcPacEnviaSolicitud, uuid), ex);
                else
                    throw new Exception(String.Format("Error al Consultar CFDI relacionados. EX: {0}. RfcEmisor: {1}, RfcProvCertif: {2}, UUID: {3}", ex.InnerException.Message, rfcReceptor, rfcPacEnviaSolicitud, uuid), ex.InnerException);
            }
            return csr;

            #endregion
        }
        /// <summary>
        /// Convenience overload that builds the proxy with BuildProxy and delegates.
        /// </summary>
        public static CancelcionServiceResponse ConsultaPeticionesPendientes(Licencia licencia, string RFCReceptor, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return ConsultaPeticionesPendientes(licencia, RFCReceptor, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Asks the cancellation services for cancellation requests pending for a receiver RFC.
        /// Nothing is signed; only the RFC is sent, and the result is mapped into XmlAcuseSAT or
        /// CodigoError plus Mensaje.
        /// </summary>
        public static CancelcionServiceResponse ConsultaPeticionesPendientes(Licencia licencia, string RFCReceptor, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            CancelcionServiceResponse csr = new CancelcionServiceResponse();
            // Sets the shared test flag for a test license.
            if (ValidTestRFC(licencia.RFC))
            {
                TestMode = true;
            }

            try
            {
                Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServiceResponse response = null;
                PAC.Ateb.CancelacionServices.CancelacionServices conector = new PAC.Ateb.CancelacionServices.CancelacionServices();
                conector.Timeout = _PACTimeout;
                conector.Proxy = myProxy;
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
                if (TestMode)
                {
                    conector.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    conector.AuthenticationHeaderValue = new PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    conector.AuthenticationHeaderValue.UserName = "<usuario-pruebas-pac>";
                    conector.AuthenticationHeaderValue.Password = "<password-pruebas-pac>";
                }
                else
                {
                    conector.Url = "https://cfdi.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    conector.AuthenticationHeaderValue = new PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    conector.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    conector.AuthenticationHeaderValue.Password = licencia.PACContraseña;
                }
                // The RFC is passed as given, without trimming or hyphen removal.
                response = conector.PeticionesPendientes(RFCReceptor);

                // An empty CodigoError means success; otherwise only the error code and message
                // are copied.
                if (String.IsNullOrEmpty(response.CodigoError))
                {
                    csr.XmlAcuseSAT = response.XmlAcuseSAT;
                }
                else
                {
                    csr.CodigoError = response.CodigoError;
                    csr.Mensaje = response.Mensaje;
                }

            }
            catch (Exception ex)
            {
                if (ex.InnerException == null)
                    throw new Exception(String.Format("Error al Consultar Peticiones Pendientes. EX: {0}. RfcReceptor: {1}", ex.Message, RFCReceptor), ex);
                else
                    throw new Exception(String.Format("Error al Consultar Peticiones Pendientes. EX: {0}. RfcReceptor: {1}", ex.InnerException.Message, RFCReceptor), ex.InnerException);
            }
            return csr;

        }
        /// <summary>
        /// Convenience overload that builds the proxy with BuildProxy and delegates.
        /// </summary>
        public static CancelcionServiceResponse AceptacionORechazo(Licencia licencia, CertificadoSelloDigital certificadoReceptor, CFDI.Comprobante comprobanteTimbrado, eFact.RespuestaSolicitud respuesta, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return AceptacionORechazo(licencia, certificadoReceptor, comprobanteTimbrado, respuesta, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Answers a pending cancellation as receiver. The method builds a
        /// SolicitudAceptacionRechazo document with the fixed RfcPacEnviaSolicitud, the receiver
        /// RFC, the current time, and a Folios element holding the UUID and the answer, signs it
        /// with the receiver's certificate and sends it to AceptacionRechazo.
        /// </summary>
        public static CancelcionServiceResponse AceptacionORechazo(Licencia licencia, CertificadoSelloDigital certificadoReceptor, CFDI.Comprobante comprobanteTimbrado, eFact.RespuestaSolicitud respuesta, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            CancelcionServiceResponse csr = new CancelcionServiceResponse();

            string rfcReceptor = comprobanteTimbrado.Receptor.Rfc;

            string rfcPacEnviaSolicitud = string.Empty;
            string uuid = string.Empty;

            // Sets the shared test flag for a test license.
            if (ValidTestRFC(licencia.RFC))
            {
                TestMode = true;
            }

            #region Solicitud Aceptacion o Rechazo

            try
            {
                // The UUID answered is the one in the comprobante's stamp.
                var objCFDIComplemento = CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);
                uuid = objCFDIComplemento.UUID;
                rfcPacEnviaSolicitud = @"ASE0209252Q1";

                XmlDocument docSolicitud = new XmlDocument();
                XmlDeclaration decl = docSolicitud.CreateXmlDeclaration("1.0", "utf-8", null);
                XmlElement rootSolicitudAceptacionRechazo = docSolicitud.CreateElement("", "SolicitudAceptacionRechazo", "http://cancelacfd.sat.gob.mx");
                docSolicitud.InsertBefore(decl, docSolicitud.DocumentElement);

                XmlAttribute attrCancelarXsd = docSolicitud.CreateAttribute("xmlns", "xsd", "http://www.w3.org/2000/xmlns/");
                attrCancelarXsd.InnerText = "http://www.w3.org/2001/XMLSchema";
                rootSolicitudAceptacionRechazo.Attributes.Append(attrCancelarXsd);

                XmlAttribute attrCancelarXsi = docSolicitud.CreateAttribute("xmlns", "xsi", "http://www.w3.org/2000/xmlns/");
                attrCancelarXsi.InnerText = "http://www.w3.org/2001/XMLSchema-instance";
                rootSolicitudAceptacionRechazo.Attributes.Append(attrCancelarXsi);

                XmlAttribute attrrfcPacEnviaSolicitud = docSolicitud.CreateAttribute("RfcPacEnviaSolicitud");
                attrrfcPacEnviaSolicitud.Value = rfcPacEnviaSolicitud;
                rootSolicitudAceptacionRechazo.Attributes.Append(attrrfcPacEnviaSolicitud);

                XmlAttribute attrrrfcReceptor = docSolicitud.CreateAttribute("RfcReceptor");
                attrrrfcReceptor.Value = rfcReceptor;
                rootSolicitudAceptacionRechazo.Attributes.Append(attrrrfcReceptor);

                XmlAttribute attrFecha = docSolicitud.CreateAttribute("Fecha");
                // Local time, sortable format, no offset.
                attrFecha.Value = DateTime.Now.ToString("s");
                rootSolicitudAceptacionRechazo.Attributes.Append(attrFecha);

                XmlElement elmFolios = docSolicitud.CreateElement("Folios", "http://cancelacfd.sat.gob.mx");

                // UUID and Respuesta are sibling elements inside a single Folios, so one call
                // answers one UUID.
                XmlElement elmUUID = docSolicitud.CreateElement("UUID", "http://cancelacfd.sat.gob.mx");
                XmlElement elmRespuesta = docSolicitud.CreateElement("Respuesta", "http://cancelacfd.sat.gob.mx");

                elmUUID.InnerText = uuid;
                // ToString writes the enum member name, not its number: Aceptacion gives
                // "Aceptacion" and Rechazo gives "Rechazo".
                elmRespuesta.InnerText = respuesta.ToString();

                elmFolios.AppendChild(elmUUID);
                elmFolios.AppendChild(elmRespuesta);

                rootSolicitudAceptacionRechazo.AppendChild(elmFolios);

                docSolicitud.AppendChild(rootSolicitudAceptacionRechazo);

                // The receiver's decrypted XML RSA key signs the request.
                string rsaPemPrivateKey = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificadoReceptor.DataB);
                RSA rsaCertificate = RSA.Create();
                rsaCertificate.FromXmlString(rsaPemPrivateKey);
                SignedXml signedXml = new SignedXml(docSolicitud);
                signedXml.SigningKey = rsaCertificate;

                // Enveloped signature over the whole document, appended after it is computed.
                Reference refSignXml = new Reference();
                refSignXml.Uri = "";
                XmlDsigEnvelopedSignatureTransform t = new XmlDsigEnvelopedSignatureTransform();
                refSignXml.AddTransform(t);
                signedXml.AddReference(refSignXml);

                byte[] decImagen = Convert.FromBase64String(certificadoReceptor.DataA);
                X509Certificate x509Certificate = new X509Certificate(decImagen);
                KeyInfo dataKeyInfo = new KeyInfo();
                KeyInfoX509Data xdata = new KeyInfoX509Data();
                xdata.AddCertificate(x509Certificate);
                xdata.AddIssuerSerial(x509Certificate.Issuer, x509Certificate.GetSerialNumberString());
                dataKeyInfo.AddClause(xdata);
                signedXml.KeyInfo = dataKeyInfo;

                signedXml.ComputeSignature();

                XmlElement xmlDigitalSignature = signedXml.GetXml();
                docSolicitud.DocumentElement.AppendChild(docSolicitud.ImportNode(xmlDigitalSignature, true));
                var requestSolicitud = docSolicitud.OuterXml;

                Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.CancelacionServiceResponse response = null;
                PAC.Ateb.CancelacionServices.CancelacionServices conector = new PAC.Ateb.CancelacionServices.CancelacionServices();
                conector.Timeout = _PACTimeout;
                conector.Proxy = myProxy;
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
                if (TestMode)
                {
                    conector.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    conector.AuthenticationHeaderValue = new PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    conector.AuthenticationHeaderValue.UserName = "<usuario-pruebas-pac>";
                    conector.AuthenticationHeaderValue.Password = "<password-pruebas-pac>";
                }
                else
                {
                    conector.Url = "https://cfdi.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    conector.AuthenticationHeaderValue = new PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    conector.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    conector.AuthenticationHeaderValue.Password = licencia.PACContraseña;
                }
                byte[] data = System.Text.Encoding.UTF8.GetBytes(requestSolicitud);
                // The signed XML is sent as UTF-8 bytes.
                response = conector.AceptacionRechazo(data);

                // Success copies only the acknowledgement XML; an error copies only the code and
                // message.
                if (String.IsNullOrEmpty(response.CodigoError))
                {
                    csr.XmlAcuseSAT = response.XmlAcuseSAT;
                }
                else
                {
                    csr.CodigoError = response.CodigoError;
                    csr.Mensaje = response.Mensaje;
                }
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null)
                    throw new Exception(String.Format("Error al AceptacionRechazo. EX: {0}. RFCReceptor: {1}, RfcPacEnviaSolicitud: {2}, UUID: {3}", ex.Message, rfcReceptor, rfcPacEnviaSolicitud, uuid), ex);
                else
                    throw new Exception(String.Format("Error al AceptacionRechazo. EX: {0}. RFCReceptor: {1}, RfcPacEnviaSolicitud: {2}, UUID: {3}", ex.InnerException.Message, rfcReceptor, rfcPacEnviaSolicitud, uuid), ex.InnerException);
            }
            return csr;

            #endregion
        }
        /// <summary>
        /// Convenience overload that builds the proxy with BuildProxy and delegates.
        /// </summary>
        public static ConsultaServiceResponse ConsultaVigencia(Licencia licencia, CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return ConsultaVigencia(licencia, comprobanteTimbrado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Queries the cancellation services for the status of a stamped comprobante by issuer RFC,
        /// receiver RFC, formatted total and UUID, and copies every field of the reply into a
        /// ConsultaServiceResponse. Nothing is signed; a null reply throws.
        /// </summary>
        public static ConsultaServiceResponse ConsultaVigencia(Licencia licencia, CFDI.Comprobante comprobanteTimbrado, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            // Sets the shared test flag for a test license.
            if (ValidTestRFC(licencia.RFC))
            {
                TestMode = true;
            }

            ConsultaServiceResponse csr = new ConsultaServiceResponse();

            try
            {
                // Deserializing the stamp fails for an unstamped comprobante, and that failure is
                // wrapped by the catch below.
                CFDI.TimbreFiscalDigital tdf = CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);

                Dramerel.eFact.SDK.PAC.Ateb.CancelacionServices.ConsultaVigenciaResp response = null;
                PAC.Ateb.CancelacionServices.CancelacionServices conector = new PAC.Ateb.CancelacionServices.CancelacionServices();
                //Timeout (en milisegundos)
                conector.Timeout = _PACTimeout;
                //Proxy
                conector.Proxy = myProxy;
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
                if (TestMode)
                {
                    conector.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    conector.AuthenticationHeaderValue = new PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    conector.AuthenticationHeaderValue.UserName = "<usuario-pruebas-pac>";
                    conector.AuthenticationHeaderValue.Password = "<password-pruebas-pac>";
                }
                else
                {
                    conector.Url = "https://cfdi.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                    conector.AuthenticationHeaderValue = new PAC.Ateb.CancelacionServices.AuthenticationHeader();
                    conector.AuthenticationHeaderValue.UserName = licencia.PACUsuario;
                    conector.AuthenticationHeaderValue.Password = licencia.PACContraseña;
                }

                // The total is formatted with the same rule as the QR URL, so both show the same
                // amount: 1160.00 is sent as "1160".
                response = conector.ConsultaVigencia(comprobanteTimbrado.Emisor.Rfc,
                    comprobanteTimbrado.Receptor.Rfc,
                    (comprobanteTimbrado.Total.ToString().Length > 25) ? Decimal.Round(comprobanteTimbrado.Total, 6).ToString() : comprobanteTimbrado.Total.ToString("#0.######"),
                    tdf.UUID);

                // A null reply is turned into an exception instead of returning an empty response.
                if (response == null) throw new Exception("Error ConsultaVigencia Acuse Nulo.");

                // Every field is copied whether or not CodigoError is set, so the caller reads the
                // status and the error code from the same object.
                csr.CodigoError = response.CodigoError;
                csr.Mensaje = response.Mensaje;
                csr.CodigoEstatus = response.CodigoEstatus;
                csr.Estado = response.Estado;
                csr.EsCancelable = response.EsCancelable;
                csr.EstatusCancelacion = response.EstatusCancelacion;
                csr.intEstatus = response.intEstatus;
                csr.FechaConsulta = response.FechaConsulta;
            }
            catch (Exception ex)
            {
                // The message carries the stack trace of the exception it wraps, so the wrapper's
                // message repeats where the failure happened.
                if (ex.InnerException == null)
                    throw new Exception("Error ConsultaVigencia. " + ex.Message + Environment.NewLine + ex.StackTrace, ex);
                else
                    throw new Exception("Error ConsultaVigencia. INNER:" + ex.InnerException.Message + Environment.NewLine + ex.InnerException.StackTrace, ex.InnerException);

            }
            return csr;
        }
        /// <summary>
        /// Builds a minimal comprobante holding only the two RFCs, the total and a stamp with the
        /// UUID, then runs the same SAT query as the comprobante overload.
        /// </summary>
        public static ConsultaServiceResponse ConsultaQRSAT(Licencia licencia, string RFCEmisor, string RFCReceptor, decimal total, string UUID, System.Net.WebProxy myProxy = null)
        {
            CFDI.Comprobante comprobante = new CFDI.Comprobante
            {
                Emisor = new CFDI.ComprobanteEmisor { Rfc = RFCEmisor },
                Receptor = new CFDI.ComprobanteReceptor { Rfc = RFCReceptor },
                Total = total
            };

            CFDI.TimbreFiscalDigital tdf = new CFDI.TimbreFiscalDigital
            {
                UUID = UUID
            };

            // The UUID is stored as a stamp complemento because the main overload reads it back
            // through TimbreFiscalDigital.Deserialize.
            comprobante.AgregarComplementoTimbre(tdf);

            return ConsultaQRSAT(licencia, comprobante, myProxy);
        }
        /// <summary>
        /// Convenience overload that builds the proxy with BuildProxy and delegates.
        /// </summary>
        public static ConsultaServiceResponse ConsultaQRSAT(Licencia licencia, CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return ConsultaQRSAT(licencia, comprobanteTimbrado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Queries the public SAT CFDI status service. Outside test mode, the license RFC must
        /// equal the issuer or receiver RFC. The query expression is built from RFCs, total and
        /// UUID, and the Acuse fields are mapped into a ConsultaServiceResponse.
        /// </summary>
        public static ConsultaServiceResponse ConsultaQRSAT(Licencia licencia, CFDI.Comprobante comprobanteTimbrado, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            // A test license sets the shared flag and skips the RFC match. With a production
            // license the match is checked even when TestMode is already true.
            if (ValidTestRFC(licencia.RFC))
            {
                TestMode = true;
            }
            else
            {
                // The comparison is exact and case-sensitive. Example: license RFC "ABC" against
                // issuer "abc" and an unrelated receiver throws.
                if (!comprobanteTimbrado.Emisor.Rfc.Equals(licencia.RFC) && !comprobanteTimbrado.Receptor.Rfc.Equals(licencia.RFC))
                    throw new Exception("RFC Emisor o Receptor de comprobante no concuerda con RFC de licencia.");
            }

            ConsultaServiceResponse csr = new ConsultaServiceResponse();

            try
            {
                CFDI.TimbreFiscalDigital tdf = CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);

                // Ampersands inside RFCs are written as &amp;, so an RFC containing "&" does not
                // split the parameters. The total uses the same formatting rule as GetQRData.
                string expresion = String.Format("?re={0}&rr={1}&tt={2}&id={3}",
                    comprobanteTimbrado.Emisor.Rfc.Replace("&", "&amp;"),
                    comprobanteTimbrado.Receptor.Rfc.Replace("&", "&amp;"),
                    (comprobanteTimbrado.Total.ToString().Length > 25) ? Decimal.Round(comprobanteTimbrado.Total, 6).ToString() : comprobanteTimbrado.Total.ToString("#0.######"),
                    tdf.UUID);

                Acuse response = null;
                ConsultaCFDIService conector = new ConsultaCFDIService();
                conector.Timeout = _PACTimeout;
                conector.Proxy = myProxy;
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
                // The test branch uses a separate test host, and the production branch the SAT
                // consultation host.
                if (TestMode)
                {
                    conector.Url = "https://pruebacfdiconsultaqr.cloudapp.net/ConsultaCFDIService.svc";
                }
                else
                {
                    conector.Url = "https://consultaqr.facturaelectronica.sat.gob.mx/ConsultaCFDIService.svc";
                    // For production the process-wide protocol is narrowed to TLS 1.2, overriding
                    // the combined value set just above; the change remains for later connections
                    // in the process.
                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                }

                response = conector.Consulta(expresion);

                // A null acknowledgement is turned into an exception.
                if (response == null) throw new Exception("Error ConsultaQRSAT Acuse Nulo.");

                // CodigoError and Mensaje are filled from CodigoEstatus and Estado, so they hold
                // the status text, not a separate error channel.
                csr.CodigoError = response.CodigoEstatus;
                csr.Mensaje = response.Estado;
                csr.CodigoEstatus = response.CodigoEstatus;
                csr.Estado = response.Estado;
                csr.EsCancelable = response.EsCancelable;
                csr.EstatusCancelacion = response.EstatusCancelacion;
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null)
                    throw new Exception("Error ConsultaQRSAT. " + ex.Message + Environment.NewLine + ex.StackTrace, ex);
                else
                    throw new Exception("Error ConsultaQRSAT. INNER:" + ex.InnerException.Message + Environment.NewLine + ex.InnerException.StackTrace, ex.InnerException);

            }
            return csr;
        }

        #region NEW
        /// <summary>
        /// Convenience overload that builds the proxy with BuildProxy and delegates.
        /// </summary>
        public static CFDI.Comprobante TimbrarComprobanteNew(Licencia licencia, CFDI.Comprobante comprobanteFirmado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return TimbrarComprobanteNew(licencia, comprobanteFirmado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Stamping against a fixed test host with fixed credentials: it ignores TestMode and the
        /// license RFC, and otherwise follows TimbrarComprobante, attaching the stamp to a clone on
        /// status 1 and throwing with a "New" prefix otherwise.
        /// </summary>
        public static CFDI.Comprobante TimbrarComprobanteNew(Licencia licencia, CFDI.Comprobante comprobanteFirmado, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            #region Timbrar

            CFDI.Comprobante cfdi = comprobanteFirmado.Clone();

            // Set before the try, so it takes effect even if building the connector fails.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;

            try
            {
                // The response, header and connector types come from a separate service proxy,
                // hence the dedicated digest helpers below.
                PAC.Pruebas.CancelacionTimbrado.Response result;
                PAC.Pruebas.CancelacionTimbrado.ResponseHeader resHeader;

                PAC.Pruebas.CancelacionTimbrado.CancelacionServices conector = new PAC.Pruebas.CancelacionTimbrado.CancelacionServices();
                conector.AuthenticationHeaderValue = new PAC.Pruebas.CancelacionTimbrado.AuthenticationHeader();

                //Proxy
                conector.Proxy = myProxy;

                //Timeout (en milisegundos)
                conector.Timeout = _PACTimeout;

                conector.Url = "http://203.0.113.67:81/CancelacionTimbrado/wsTimbrado.asmx";
                conector.AuthenticationHeaderValue.UserName = "<usuario-pruebas-pac>";
                conector.AuthenticationHeaderValue.Password = "<password-pruebas-pac>";
                // The test configuration header sends TimbrarDuplicados as false with every
                // request.
                conector.TestConfigHeaderValue = new PAC.Pruebas.CancelacionTimbrado.TestConfigHeader()
                {
                    TimbrarDuplicados = false
                };

                // The request body is serialized from the argument; the stamp is attached to the
                // clone.
                byte[] data = System.Text.Encoding.UTF8.GetBytes(comprobanteFirmado.Serialize(false));
                result = conector.GeneraTimbre(data);
                resHeader = conector.ResponseHeaderValue;

                // A missing header is a failure, reported with any error and raw Timbre that came
                // back.
                if (resHeader == null)
                {
                    string errorPACRequest = string.Empty;
                    if (result == null || result.Error == null)
                        errorPACRequest = String.Format("New Servicio Timbrado ATEB. PACHeaders=NULL; PACServiceResult=NULL");
                    else
                        errorPACRequest = String.Format("New Servicio Timbrado ATEB. PACHeaders=NULL; PACServiceResult={0}; PACServiceResultTimbre={1}"
                            , DigestResponseErrorPACNew(result.Error), result.Timbre);

                    throw new Exception(errorPACRequest);
                }

                // Only status 1 counts as success.
                if (resHeader.Estatus.Equals(1))
                {
                    XmlDocument resultDocXml = new XmlDocument();
                    resultDocXml.LoadXml(result.Timbre);
                    if (cfdi.Complemento == null) cfdi.Complemento = new CFDI.ComprobanteComplemento();
                    cfdi.Complemento.Any.Add(resultDocXml.DocumentElement);
                }
                else
                {
                    if (result == null || result.Error == null)
                        throw new Exception(String.Format("New Servicio Timbrado ATEB. PACHeaders:{0}; PACServiceError:NULL", DigestHeaderResponsePACNew(resHeader)));
                    else
                        throw new Exception(String.Format("New Servicio Timbrado ATEB. PACHeaders:{0}; PACServiceError:{1}"
                            , DigestHeaderResponsePACNew(resHeader), DigestResponseErrorPACNew(result.Error)));
                }
            }
            catch (Exception ex)
            {
                // The wrapper message also includes the stack trace of the exception it wraps.
                if (ex.InnerException == null)
                    throw new Exception("New SDK " + VersionSDK() + " Error al generar timbre. EX:" + ex.Message + Environment.NewLine + ex.StackTrace, ex);
                else
                    throw new Exception("New SDK " + VersionSDK() + " Error al generar timbre. INNEREX:" + ex.InnerException.Message + Environment.NewLine + ex.InnerException.StackTrace, ex.InnerException);
            }

            return cfdi;

            #endregion
        }

        /// <summary>
        /// Regresa un string separado por renglones con la info de error en el PAC
        /// </summary>
        private static String DigestHeaderResponsePACNew(PAC.Pruebas.CancelacionTimbrado.ResponseHeader _resHeader)
        {

            String Info = " trackId:{0}" + Environment.NewLine +
            " RequestDateTime:{1}" + Environment.NewLine +
            " IPCaller:{2}" + Environment.NewLine +
            " ClienteId:{3}" + Environment.NewLine +
            " Estatus:{4}" + Environment.NewLine +
            " ID:{5}" + Environment.NewLine +
            " Detail:{6}" + Environment.NewLine +
            " Ambiente:{7}";
            return String.Format(Info,
                    _resHeader.trackId, _resHeader.RequestDateTime, _resHeader.IPCaller, _resHeader.ClienteId,
                    _resHeader.Estatus, _resHeader.ID, _resHeader.Detail, _resHeader.Ambiente);

        }
        /// <summary>
        /// Recibe un objeto de Respuesta del servicio del PAC y regresa un string con la información de error
        /// </summary>
        private static String DigestResponseErrorPACNew(PAC.Pruebas.CancelacionTimbrado.ResponseError _resError)
        {

            // Error digest for the separate test service types, with one line per verification
            // error when the list exists.
            String _errVerificacion = string.Empty;
            if (_resError.ErroresVerificacion != null)
            {
                foreach (PAC.Pruebas.CancelacionTimbrado.VerificationError _vError in _resError.ErroresVerificacion)
                {
                    _errVerificacion += String.Format(Environment.NewLine + " Codigo={0} Descripcion={1}", _vError.Codigo, _vError.Descripcion);
                }
                return String.Format(" Codigo={0} Descripcion={1}" + Environment.NewLine + " ErroresVerificacion={2}",
                                      _resError.Codigo, _resError.Descripcion, _errVerificacion);
            }
            else
            {
                return String.Format(" Codigo={0} Descripcion={1}",
                                     _resError.Codigo, _resError.Descripcion);
            }
        }


        /// <summary>
        /// Convenience overload that builds the proxy with BuildProxy and delegates.
        /// </summary>
        public static CancelcionServiceResponse SolicitudCancelacionNew(Licencia licencia, CertificadoSelloDigital certificadoEmisor, CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return SolicitudCancelacionNew(licencia, certificadoEmisor, comprobanteTimbrado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Sends a signed Cancelacion document to a fixed test host with fixed credentials, without
        /// TestMode or the license RFC. It takes no reason or substitution folio, so none is
        /// validated or sent.
        /// </summary>
        public static CancelcionServiceResponse SolicitudCancelacionNew(Licencia licencia, CertificadoSelloDigital certificadoEmisor, CFDI.Comprobante comprobanteTimbrado, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            CancelcionServiceResponse csr = new CancelcionServiceResponse();

            string rfcEmisor = comprobanteTimbrado.Emisor.Rfc;

            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;

            #region CFDI Relacionados

            try
            {

                // The UUID is read from the stamp, so the comprobante must be stamped.
                CFDI.TimbreFiscalDigital cfdiTimbrado = CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);

                XmlDocument docCancelar = new XmlDocument();
                XmlDeclaration decl = docCancelar.CreateXmlDeclaration("1.0", "utf-8", null);
                XmlElement rootCancelar = docCancelar.CreateElement("", "Cancelacion", "http://cancelacfd.sat.gob.mx");
                docCancelar.InsertBefore(decl, docCancelar.DocumentElement);

                XmlAttribute attrCancelarXsd = docCancelar.CreateAttribute("xmlns", "xsd", "http://www.w3.org/2000/xmlns/");
                attrCancelarXsd.InnerText = "http://www.w3.org/2001/XMLSchema";
                rootCancelar.Attributes.Append(attrCancelarXsd);

                XmlAttribute attrCancelarXsi = docCancelar.CreateAttribute("xmlns", "xsi", "http://www.w3.org/2000/xmlns/");
                attrCancelarXsi.InnerText = "http://www.w3.org/2001/XMLSchema-instance";
                rootCancelar.Attributes.Append(attrCancelarXsi);

                XmlAttribute attrRfc = docCancelar.CreateAttribute("RfcEmisor");
                attrRfc.Value = rfcEmisor;
                rootCancelar.Attributes.Append(attrRfc);

                XmlAttribute attrFecha = docCancelar.CreateAttribute("Fecha");
                attrFecha.Value = DateTime.Now.ToString("s");
                rootCancelar.Attributes.Append(attrFecha);

                // Here Folios contains a bare UUID element, with no Folio element, Motivo or
                // FolioSustitucion.
                XmlElement elmFolios = docCancelar.CreateElement("Folios", "http://cancelacfd.sat.gob.mx");
                XmlElement elmUUID = docCancelar.CreateElement("UUID", "http://cancelacfd.sat.gob.mx");
                elmUUID.InnerText = cfdiTimbrado.UUID;
                elmFolios.AppendChild(elmUUID);

                rootCancelar.AppendChild(elmFolios);

                docCancelar.AppendChild(rootCancelar);

                // The issuer's decrypted XML RSA key and base64 certificate sign the request as an
                // enveloped whole-document signature.
                string rsaPemPrivateKey = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificadoEmisor.DataB);
                RSA rsaCertificate = RSA.Create();
                rsaCertificate.FromXmlString(rsaPemPrivateKey);
                SignedXml signedXml = new SignedXml(docCancelar);
                signedXml.SigningKey = rsaCertificate;

                Reference refSignXml = new Reference();
                refSignXml.Uri = "";
                XmlDsigEnvelopedSignatureTransform t = new XmlDsigEnvelopedSignatureTransform();
                refSignXml.AddTransform(t);
                signedXml.AddReference(refSignXml);

                byte[] decImagen = Convert.FromBase64String(certificadoEmisor.DataA);
                X509Certificate x509Certificate = new X509Certificate(decImagen);
                KeyInfo dataKeyInfo = new KeyInfo();
                KeyInfoX509Data xdata = new KeyInfoX509Data();
                xdata.AddCertificate(x509Certificate);
                xdata.AddIssuerSerial(x509Certificate.Issuer, x509Certificate.GetSerialNumberString());
                dataKeyInfo.AddClause(xdata);
                signedXml.KeyInfo = dataKeyInfo;

                signedXml.ComputeSignature();

                XmlElement xmlDigitalSignature = signedXml.GetXml();
                // The Signature is appended after it is computed.
                docCancelar.DocumentElement.AppendChild(docCancelar.ImportNode(xmlDigitalSignature, true));
                var requestCancelar = docCancelar.OuterXml;

                Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServiceResponse response = null;
                PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices conector = new PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices();
                conector.Timeout = _PACTimeout;
                conector.Proxy = myProxy;
                conector.Url = "http://203.0.113.67:81/CancelacionServicesNew/CancelacionServices.asmx";
                conector.AuthenticationHeaderValue = new PAC.Ateb.Pruebas.CancelacionServicesNew.AuthenticationHeader();
                conector.AuthenticationHeaderValue.UserName = "<usuario-pruebas-pac>";
                conector.AuthenticationHeaderValue.Password = "<password-pruebas-pac>";
                byte[] data = System.Text.Encoding.UTF8.GetBytes(requestCancelar);
                response = conector.CancelaCFDIs(data);

                // An empty CodigoError copies the acknowledgement; otherwise the code and message.
                if (String.IsNullOrEmpty(response.CodigoError))
                {
                    csr.XmlAcuseSAT = response.XmlAcuseSAT;
                }
                else
                {
                    csr.CodigoError = response.CodigoError;
                    csr.Mensaje = response.Mensaje;
                }
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null)
                    throw new Exception(String.Format("New Error al cancelar comprobante. EX: {0}. RFC: {1}", ex.Message, rfcEmisor), ex);
                else
                    throw new Exception(String.Format("New Error al cancelar comprobante. EX: {0}. RFC: {1}", ex.InnerException.Message, rfcEmisor), ex.InnerException);
            }
            return csr;

            #endregion
        }
        /// <summary>
        /// Convenience overload that builds the proxy with BuildProxy and delegates.
        /// </summary>
        public static CancelcionServiceResponse ConsultaCFDIRelacionadosNew(Licencia licencia, CertificadoSelloDigital certificadoReceptor, CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return ConsultaCFDIRelacionadosNew(licencia, certificadoReceptor, comprobanteTimbrado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Same related-documents request as ConsultaCFDIRelacionados, signed with the receiver's
        /// certificate, but sent to a fixed test host with fixed credentials through the separate
        /// test proxy types and without touching TestMode.
        /// </summary>
        public static CancelcionServiceResponse ConsultaCFDIRelacionadosNew(Licencia licencia, CertificadoSelloDigital certificadoReceptor, CFDI.Comprobante comprobanteTimbrado, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            CancelcionServiceResponse csr = new CancelcionServiceResponse();

            string rfcReceptor = comprobanteTimbrado.Receptor.Rfc;

            string rfcPacEnviaSolicitud = string.Empty;
            string uuid = string.Empty;
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
            #region CFDI Relacionados

            try
            {
                // The UUID comes from the stamp, and the fixed RfcPacEnviaSolicitud value is
                // written as the sender.
                var objCFDIComplemento = CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);
                uuid = objCFDIComplemento.UUID;
                rfcPacEnviaSolicitud = @"ASE0209252Q1";

                XmlDocument docPeticionCFDIRelacionado = new XmlDocument();
                XmlDeclaration decl = docPeticionCFDIRelacionado.CreateXmlDeclaration("1.0", "utf-8", null);
                XmlElement rootPeticionConsultaRelacionados = docPeticionCFDIRelacionado.CreateElement("", "PeticionConsultaRelacionados", "http://cancelacfd.sat.gob.mx");
                docPeticionCFDIRelacionado.InsertBefore(decl, docPeticionCFDIRelacionado.DocumentElement);

                XmlAttribute attrCancelarXsd = docPeticionCFDIRelacionado.CreateAttribute("xmlns", "xsd", "http://www.w3.org/2000/xmlns/");
                attrCancelarXsd.InnerText = "http://www.w3.org/2001/XMLSchema";
                rootPeticionConsultaRelacionados.Attributes.Append(attrCancelarXsd);

                XmlAttribute attrCancelarXsi = docPeticionCFDIRelacionado.CreateAttribute("xmlns", "xsi", "http://www.w3.org/2000/xmlns/");
                attrCancelarXsi.InnerText = "http://www.w3.org/2001/XMLSchema-instance";
                rootPeticionConsultaRelacionados.Attributes.Append(attrCancelarXsi);

                XmlAttribute attrrrfcReceptor = docPeticionCFDIRelacionado.CreateAttribute("RfcReceptor");
                attrrrfcReceptor.Value = rfcReceptor;
                rootPeticionConsultaRelacionados.Attributes.Append(attrrrfcReceptor);

                XmlAttribute attrrfcPacEnviaSolicitud = docPeticionCFDIRelacionado.CreateAttribute("RfcPacEnviaSolicitud");
                attrrfcPacEnviaSolicitud.Value = rfcPacEnviaSolicitud;
                rootPeticionConsultaRelacionados.Attributes.Append(attrrfcPacEnviaSolicitud);

                XmlAttribute attrUuid = docPeticionCFDIRelacionado.CreateAttribute("Uuid");
                attrUuid.Value = uuid;
                rootPeticionConsultaRelacionados.Attributes.Append(attrUuid);

                docPeticionCFDIRelacionado.AppendChild(rootPeticionConsultaRelacionados);

                // The receiver's key and certificate sign the whole document with an enveloped
                // signature.
                string rsaPemPrivateKey = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificadoReceptor.DataB);
                RSA rsaCertificate = RSA.Create();
                rsaCertificate.FromXmlString(rsaPemPrivateKey);
                SignedXml signedXml = new SignedXml(docPeticionCFDIRelacionado);
                signedXml.SigningKey = rsaCertificate;

                Reference refSignXml = new Reference();
                refSignXml.Uri = "";
                XmlDsigEnvelopedSignatureTransform t = new XmlDsigEnvelopedSignatureTransform();
                refSignXml.AddTransform(t);
                signedXml.AddReference(refSignXml);

                byte[] decImagen = Convert.FromBase64String(certificadoReceptor.DataA);
                X509Certificate x509Certificate = new X509Certificate(decImagen);
                KeyInfo dataKeyInfo = new KeyInfo();
                KeyInfoX509Data xdata = new KeyInfoX509Data();
                xdata.AddCertificate(x509Certificate);
                xdata.AddIssuerSerial(x509Certificate.Issuer, x509Certificate.GetSerialNumberString());
                dataKeyInfo.AddClause(xdata);
                signedXml.KeyInfo = dataKeyInfo;

                signedXml.ComputeSignature();

                XmlElement xmlDigitalSignature = signedXml.GetXml();
                docPeticionCFDIRelacionado.DocumentElement.AppendChild(docPeticionCFDIRelacionado.ImportNode(xmlDigitalSignature, true));
                var requestCFDIRelacionado = docPeticionCFDIRelacionado.OuterXml;

                Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServiceResponse response = null;
                PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices conector = new PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices();
                conector.Timeout = _PACTimeout;
                conector.Proxy = myProxy;
                conector.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                conector.AuthenticationHeaderValue = new PAC.Ateb.Pruebas.CancelacionServicesNew.AuthenticationHeader();
                conector.AuthenticationHeaderValue.UserName = "<usuario-pruebas-pac>";
                conector.AuthenticationHeaderValue.Password = "<password-pruebas-pac>";

                byte[] data = System.Text.Encoding.UTF8.GetBytes(requestCFDIRelacionado);
                // The signed XML is sent as UTF-8 bytes.
                response = conector.ConsultaRelacionados(data);

                // Success copies only the acknowledgement; an error copies only the code and
                // message.
                if (String.IsNullOrEmpty(response.CodigoError))
                {
                    csr.XmlAcuseSAT = response.XmlAcuseSAT;
                }
                else
                {
                    csr.CodigoError = response.CodigoError;
                    csr.Mensaje = response.Mensaje;
                }

            }
            catch (Exception ex)
            {
                if (ex.InnerException == null)
                    throw new Exception(String.Format("New Error al Consultar CFDI relacionados. EX: {0}. RfcEmisor: {1}, RfcProvCertif: {2}, UUID: {3}", ex.Message, rfcReceptor, rfcPacEnviaSolicitud, uuid), ex);
                else
                    throw new Exception(String.Format("New Error al Consultar CFDI relacionados. EX: {0}. RfcEmisor: {1}, RfcProvCertif: {2}, UUID: {3}", ex.InnerException.Message, rfcReceptor, rfcPacEnviaSolicitud, uuid), ex.InnerException);
            }
            return csr;

            #endregion
        }
        /// <summary>
        /// Convenience overload that builds the proxy with BuildProxy and delegates.
        /// </summary>
        public static CancelcionServiceResponse ConsultaPeticionesPendientesNew(Licencia licencia, string RFCReceptor, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return ConsultaPeticionesPendientesNew(licencia, RFCReceptor, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Pending-request query for a receiver RFC against a fixed test host with fixed
        /// credentials; nothing is signed and TestMode is not read.
        /// </summary>
        public static CancelcionServiceResponse ConsultaPeticionesPendientesNew(Licencia licencia, string RFCReceptor, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
            CancelcionServiceResponse csr = new CancelcionServiceResponse();

            try
            {
                Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServiceResponse response = null;
                PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices conector = new PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices();
                conector.Timeout = _PACTimeout;
                conector.Proxy = myProxy;
                conector.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                conector.AuthenticationHeaderValue = new PAC.Ateb.Pruebas.CancelacionServicesNew.AuthenticationHeader();
                conector.AuthenticationHeaderValue.UserName = "<usuario-pruebas-pac>";
                conector.AuthenticationHeaderValue.Password = "<password-pruebas-pac>";
                response = conector.PeticionesPendientes(RFCReceptor);

                // Success copies only the acknowledgement; an error copies only the code and
                // message.
                if (String.IsNullOrEmpty(response.CodigoError))
                {
                    csr.XmlAcuseSAT = response.XmlAcuseSAT;
                }
                else
                {
                    csr.CodigoError = response.CodigoError;
                    csr.Mensaje = response.Mensaje;
                }

            }
            catch (Exception ex)
            {
                if (ex.InnerException == null)
                    throw new Exception(String.Format("New Error al Consultar Peticiones Pendientes. EX: {0}. RfcReceptor: {1}", ex.Message, RFCReceptor), ex);
                else
                    throw new Exception(String.Format("New Error al Consultar Peticiones Pendientes. EX: {0}. RfcReceptor: {1}", ex.InnerException.Message, RFCReceptor), ex.InnerException);
            }
            return csr;

        }
        /// <summary>
        /// Convenience overload that builds the proxy with BuildProxy and delegates.
        /// </summary>
        public static CancelcionServiceResponse AceptacionORechazoNew(Licencia licencia, CertificadoSelloDigital certificadoReceptor, CFDI.Comprobante comprobanteTimbrado, eFact.RespuestaSolicitud respuesta, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return AceptacionORechazoNew(licencia, certificadoReceptor, comprobanteTimbrado, respuesta, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Same acceptance or rejection request as AceptacionORechazo, signed with the receiver's
        /// certificate, sent to a fixed test host with fixed credentials through the separate test
        /// proxy types.
        /// </summary>
        public static CancelcionServiceResponse AceptacionORechazoNew(Licencia licencia, CertificadoSelloDigital certificadoReceptor, CFDI.Comprobante comprobanteTimbrado, eFact.RespuestaSolicitud respuesta, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }

            CancelcionServiceResponse csr = new CancelcionServiceResponse();

            string rfcReceptor = comprobanteTimbrado.Receptor.Rfc;

            string rfcPacEnviaSolicitud = string.Empty;
            string uuid = string.Empty;
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
            #region Solicitud Aceptacion o Rechazo

            try
            {
                var objCFDIComplemento = CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);
                uuid = objCFDIComplemento.UUID;
                rfcPacEnviaSolicitud = @"ASE0209252Q1";

                XmlDocument docSolicitud = new XmlDocument();
                XmlDeclaration decl = docSolicitud.CreateXmlDeclaration("1.0", "utf-8", null);
                XmlElement rootSolicitudAceptacionRechazo = docSolicitud.CreateElement("", "SolicitudAceptacionRechazo", "http://cancelacfd.sat.gob.mx");
                docSolicitud.InsertBefore(decl, docSolicitud.DocumentElement);

                XmlAttribute attrCancelarXsd = docSolicitud.CreateAttribute("xmlns", "xsd", "http://www.w3.org/2000/xmlns/");
                attrCancelarXsd.InnerText = "http://www.w3.org/2001/XMLSchema";
                rootSolicitudAceptacionRechazo.Attributes.Append(attrCancelarXsd);

                XmlAttribute attrCancelarXsi = docSolicitud.CreateAttribute("xmlns", "xsi", "http://www.w3.org/2000/xmlns/");
                attrCancelarXsi.InnerText = "http://www.w3.org/2001/XMLSchema-instance";
                rootSolicitudAceptacionRechazo.Attributes.Append(attrCancelarXsi);

                XmlAttribute attrrfcPacEnviaSolicitud = docSolicitud.CreateAttribute("RfcPacEnviaSolicitud");
                attrrfcPacEnviaSolicitud.Value = rfcPacEnviaSolicitud;
                rootSolicitudAceptacionRechazo.Attributes.Append(attrrfcPacEnviaSolicitud);

                XmlAttribute attrrrfcReceptor = docSolicitud.CreateAttribute("RfcReceptor");
                attrrrfcReceptor.Value = rfcReceptor;
                rootSolicitudAceptacionRechazo.Attributes.Append(attrrrfcReceptor);

                XmlAttribute attrFecha = docSolicitud.CreateAttribute("Fecha");
                attrFecha.Value = DateTime.Now.ToString("s");
                rootSolicitudAceptacionRechazo.Attributes.Append(attrFecha);

                XmlElement elmFolios = docSolicitud.CreateElement("Folios", "http://cancelacfd.sat.gob.mx");

                XmlElement elmUUID = docSolicitud.CreateElement("UUID", "http://cancelacfd.sat.gob.mx");
                XmlElement elmRespuesta = docSolicitud.CreateElement("Respuesta", "http://cancelacfd.sat.gob.mx");

                elmUUID.InnerText = uuid;
                // The enum name, "Aceptacion" or "Rechazo", is written as the answer.
                elmRespuesta.InnerText = respuesta.ToString();

                elmFolios.AppendChild(elmUUID);
                elmFolios.AppendChild(elmRespuesta);

                rootSolicitudAceptacionRechazo.AppendChild(elmFolios);

                docSolicitud.AppendChild(rootSolicitudAceptacionRechazo);

                // The receiver's decrypted XML RSA key and certificate produce an enveloped
                // whole-document signature.
                string rsaPemPrivateKey = Dramerel.eFact.SDK.Utilerias.Crypter.Decrypt(certificadoReceptor.DataB);
                RSA rsaCertificate = RSA.Create();
                rsaCertificate.FromXmlString(rsaPemPrivateKey);
                SignedXml signedXml = new SignedXml(docSolicitud);
                signedXml.SigningKey = rsaCertificate;

                Reference refSignXml = new Reference();
                refSignXml.Uri = "";
                XmlDsigEnvelopedSignatureTransform t = new XmlDsigEnvelopedSignatureTransform();
                refSignXml.AddTransform(t);
                signedXml.AddReference(refSignXml);

                byte[] decImagen = Convert.FromBase64String(certificadoReceptor.DataA);
                X509Certificate x509Certificate = new X509Certificate(decImagen);
                KeyInfo dataKeyInfo = new KeyInfo();
                KeyInfoX509Data xdata = new KeyInfoX509Data();
                xdata.AddCertificate(x509Certificate);
                xdata.AddIssuerSerial(x509Certificate.Issuer, x509Certificate.GetSerialNumberString());
                dataKeyInfo.AddClause(xdata);
                signedXml.KeyInfo = dataKeyInfo;

                signedXml.ComputeSignature();

                XmlElement xmlDigitalSignature = signedXml.GetXml();
                docSolicitud.DocumentElement.AppendChild(docSolicitud.ImportNode(xmlDigitalSignature, true));
                var requestSolicitud = docSolicitud.OuterXml;

                Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServiceResponse response = null;
                PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices conector = new PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices();
                conector.Timeout = _PACTimeout;
                conector.Proxy = myProxy;
                conector.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                conector.AuthenticationHeaderValue = new PAC.Ateb.Pruebas.CancelacionServicesNew.AuthenticationHeader();
                conector.AuthenticationHeaderValue.UserName = "<usuario-pruebas-pac>";
                conector.AuthenticationHeaderValue.Password = "<password-pruebas-pac>";
                byte[] data = System.Text.Encoding.UTF8.GetBytes(requestSolicitud);
                response = conector.AceptacionRechazo(data);

                // Success copies only the acknowledgement; an error copies only the code and
                // message.
                if (String.IsNullOrEmpty(response.CodigoError))
                {
                    csr.XmlAcuseSAT = response.XmlAcuseSAT;
                }
                else
                {
                    csr.CodigoError = response.CodigoError;
                    csr.Mensaje = response.Mensaje;
                }
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null)
                    throw new Exception(String.Format("New Error al AceptacionRechazo. EX: {0}. RFCReceptor: {1}, RfcPacEnviaSolicitud: {2}, UUID: {3}", ex.Message, rfcReceptor, rfcPacEnviaSolicitud, uuid), ex);
                else
                    throw new Exception(String.Format("New Error al AceptacionRechazo. EX: {0}. RFCReceptor: {1}, RfcPacEnviaSolicitud: {2}, UUID: {3}", ex.InnerException.Message, rfcReceptor, rfcPacEnviaSolicitud, uuid), ex.InnerException);
            }
            return csr;

            #endregion
        }
        /// <summary>
        /// Convenience overload that builds the proxy with BuildProxy and delegates.
        /// </summary>
        public static ConsultaServiceResponse ConsultaVigenciaNew(Licencia licencia, CFDI.Comprobante comprobanteTimbrado, string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            return ConsultaVigenciaNew(licencia, comprobanteTimbrado, BuildProxy(UrlProxy, PortProxy, userProxy, pwdProxy));
        }
        /// <summary>
        /// Status query like ConsultaVigencia, with the same total formatting and full field
        /// mapping, sent to a fixed test host through the separate test proxy types regardless of
        /// TestMode.
        /// </summary>
        public static ConsultaServiceResponse ConsultaVigenciaNew(Licencia licencia, CFDI.Comprobante comprobanteTimbrado, System.Net.WebProxy myProxy = null)
        {
            if (!licencia.EsValida())
            {
                throw new Exception("Licencia Inválida.");
            }
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Ssl3 | System.Net.SecurityProtocolType.Tls | System.Net.SecurityProtocolType.Tls11 | System.Net.SecurityProtocolType.Tls12;
            ConsultaServiceResponse csr = new ConsultaServiceResponse();

            try
            {
                CFDI.TimbreFiscalDigital tdf = CFDI.TimbreFiscalDigital.Deserialize(comprobanteTimbrado);

                Dramerel.eFact.SDK.PAC.Ateb.Pruebas.CancelacionServicesNew.ConsultaVigenciaResp response = null;
                PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices conector = new PAC.Ateb.Pruebas.CancelacionServicesNew.CancelacionServices();
                //Timeout (en milisegundos)
                conector.Timeout = _PACTimeout;
                //Proxy
                conector.Proxy = myProxy;
                conector.Url = "https://develop.timbrado.com.mx/CancelacionServices/CancelacionServices.asmx";
                conector.AuthenticationHeaderValue = new PAC.Ateb.Pruebas.CancelacionServicesNew.AuthenticationHeader();
                conector.AuthenticationHeaderValue.UserName = "<usuario-pruebas-pac>";
                conector.AuthenticationHeaderValue.Password = "<password-pruebas-pac>";

                response = conector.ConsultaVigencia(comprobanteTimbrado.Emisor.Rfc,
                    comprobanteTimbrado.Receptor.Rfc,
                    (comprobanteTimbrado.Total.ToString().Length > 25) ? Decimal.Round(comprobanteTimbrado.Total, 6).ToString() : comprobanteTimbrado.Total.ToString("#0.######"),
                    tdf.UUID);

                // A null reply is turned into an exception.
                if (response == null) throw new Exception("New Error ConsultaVigencia Acuse Nulo.");

                csr.CodigoError = response.CodigoError;
                csr.Mensaje = response.Mensaje;
                csr.CodigoEstatus = response.CodigoEstatus;
                csr.Estado = response.Estado;
                csr.EsCancelable = response.EsCancelable;
                csr.EstatusCancelacion = response.EstatusCancelacion;
                csr.intEstatus = response.intEstatus;
                csr.FechaConsulta = response.FechaConsulta;
            }
            catch (Exception ex)
            {
                if (ex.InnerException == null)
                    throw new Exception("New Error ConsultaVigencia. " + ex.Message + Environment.NewLine + ex.StackTrace, ex);
                else
                    throw new Exception("New Error ConsultaVigencia. INNER:" + ex.InnerException.Message + Environment.NewLine + ex.InnerException.StackTrace, ex.InnerException);
            }
            return csr;
        }
        #endregion

        /// <summary>
        /// Returns null when no proxy host is given, which leaves each connector's Proxy null. With
        /// a host, a user name switches to explicit NetworkCredential with the given password;
        /// without one, the process's default credentials are used. Example: host given and empty
        /// user gives UseDefaultCredentials set to true.
        /// </summary>
        private static System.Net.WebProxy BuildProxy(string UrlProxy, int PortProxy, string userProxy, string pwdProxy)
        {
            System.Net.WebProxy myProxy = null;
            if (!String.IsNullOrEmpty(UrlProxy))
            {
                myProxy = new System.Net.WebProxy(UrlProxy, PortProxy);
                if (!String.IsNullOrEmpty(userProxy))
                {
                    myProxy.UseDefaultCredentials = false;
                    myProxy.Credentials = new System.Net.NetworkCredential(userProxy, pwdProxy);
                }
                else
                    myProxy.UseDefaultCredentials = true;
            }
            return myProxy;
        }

        /// <summary>
        /// Reading this property picks the validator address from TestMode and, as a side effect,
        /// stores the matching encrypted connection string in ConnectionString.
        /// </summary>
        public static string URLAzureDRAMERELServiceValidator
        {
            get
            {
                // Test mode points at a local service and a test database string; production at
                // the hosted service and its database string. Both strings are passed through
                // Licencia.Encrypt before being stored.
                if (TestMode)
                {
                    _URLAzureDRAMERELServiceValidator = "http://localhost:1616/ServicioAdmonLicencia";
                    ConnectionString = Dramerel.eFact.SDK.Comun.Licencia.Encrypt("Data Source=sqlserver.example;Initial Catalog=dramerel_validador_cfd;Persist Security Info=True;User ID=<db-user>;Password=<db-password>;Application Name=ValidadorCFD;");
                }
                else
                {
                    _URLAzureDRAMERELServiceValidator = "http://validador.vendor.example/ServiceCFDValidator.svc";
                    ConnectionString = Dramerel.eFact.SDK.Comun.Licencia.Encrypt("Server=tcp:validador-db.example,1433;Database=dramerel_validador_cfd;User ID=<db-user>;Password=<db-password>;Trusted_Connection=False;Encrypt=True;");
                }

                return _URLAzureDRAMERELServiceValidator;
            }
            // Assigned values are discarded; the address is always recomputed by the getter.
            set
            {

            }
        }
        /// <summary>
        /// Filled only by the validator URL getter, so code must read that property before using
        /// this value.
        /// </summary>
        private static string ConnectionString { get => _connectionString; set => _connectionString = value; }

        #region Funciones para validador

        /// <summary>
        /// Loads an XML file and sends it as UTF-8 to a validation web service, returning the
        /// service's text result. The test connector uses a fixed address; the production one uses
        /// ValidaURL when it is non-blank. Both authenticate with the license's PAC user and
        /// password.
        /// </summary>
        public static string ValidarComprobante(string rutaXML, Licencia licencia)
        {

            XmlDocument doc = null;
            string resultValidacion = string.Empty;
            Dramerel.eFact.SDK.PAC.Ateb.Pruebas.ValidaCFD.Service1 pruebasConector = null;
            Dramerel.eFact.SDK.PAC.Ateb.ValidaCFD.Service1 atebConector = null;

            // The connector is chosen here and the same flag is read again before the call, so
            // changing TestMode from another thread in between can leave the chosen connector
            // null.
            if (TestMode)

            {
                pruebasConector = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.ValidaCFD.Service1();
                pruebasConector.Url = @"http://203.0.113.75:8012/wsvalidacfd/wsValidaCFD.asmx";
                pruebasConector.AuthenticationSoapHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.Pruebas.ValidaCFD.AuthenticationSoapHeader();
                pruebasConector.AuthenticationSoapHeaderValue.User = licencia.PACUsuario;
                pruebasConector.AuthenticationSoapHeaderValue.Password = licencia.PACContraseña;
            }

            else
            {
                atebConector = new Dramerel.eFact.SDK.PAC.Ateb.ValidaCFD.Service1();
                // A blank or empty ValidaURL falls back to the built-in address; a null ValidaURL
                // throws at Trim.
                if (ValidaURL.Trim().Length <= 0)
                    atebConector.Url = @"http://red.cofidi.com.mx:8090/wsValidaCFD/wsValidaCFD.asmx";
                else
                    atebConector.Url = ValidaURL;

                atebConector.AuthenticationSoapHeaderValue = new Dramerel.eFact.SDK.PAC.Ateb.ValidaCFD.AuthenticationSoapHeader();
                atebConector.AuthenticationSoapHeaderValue.User = licencia.PACUsuario;
                atebConector.AuthenticationSoapHeaderValue.Password = licencia.PACContraseña;
            }

            try
            {
                doc = new XmlDocument();
                // The file is parsed first, so malformed XML never reaches the service; OuterXml
                // then re-serializes the loaded document.
                doc.Load(rutaXML);

                byte[] content = System.Text.Encoding.UTF8.GetBytes(doc.OuterXml);

                if (TestMode)
                {
                    resultValidacion = pruebasConector.validaCFD(content);
                }
                else
                {
                    resultValidacion = atebConector.validaCFD(content);
                }

            }
            catch (XmlException ex)
            {
                // Only XmlException is turned into an "Error ..." string; network and SOAP
                // failures propagate to the caller as exceptions.
                if (ex.InnerException != null)
                    resultValidacion = String.Format("Error {0}  Inner: {1}", ex.Message, ex.InnerException.Message);
                else
                    resultValidacion = "Error " + ex.Message;
            }

            return resultValidacion;
        }

        /// <summary>
        /// Asks the license service whether numTotal validations are allowed for the license RFC
        /// and writes the available and used counts into the ref parameters.
        /// </summary>
        public static Dramerel.eFact.SDK.ServicioAdmonLicencia.ValidarLicenciaCFDResultado ValidarLicenciaValidacion(Licencia licencia, ref int validacionesDisponibles, ref int validacionesRealizadas, int numTotal)
        {
            Dramerel.eFact.SDK.ServicioAdmonLicencia.ValidarLicenciaCFDResultado objResultado = new Dramerel.eFact.SDK.ServicioAdmonLicencia.ValidarLicenciaCFDResultado();

            Dramerel.eFact.SDK.ServicioAdmonLicencia.ServiceCFDValidator prAdmonLicencia = new Dramerel.eFact.SDK.ServicioAdmonLicencia.ServiceCFDValidator();
            // Reading the URL property here also fills ConnectionString, which the next call
            // passes on; reversing these two steps would send a null or stale connection string.
            prAdmonLicencia.Url = URLAzureDRAMERELServiceValidator;

            objResultado = prAdmonLicencia.ValidarLicenciaCFDSolicitud(numTotal, true, licencia.RFC, ConnectionString);

            // Both ref values are overwritten from the service result, whatever the caller passed
            // in.
            validacionesDisponibles = objResultado.NumDisponibles;
            validacionesRealizadas = objResultado.NumRealizadas;

            return objResultado;
        }

        /// <summary>
        /// Reports the planned and correct validation counts for an RFC to the license service; as
        /// above, the URL property is read first so ConnectionString is filled.
        /// </summary>
        public static Dramerel.eFact.SDK.ServicioAdmonLicencia.ActualizaLicenciaValidacionResultado ActualizaLicenciaValidacion(string rfc, int validacionesARealizar, int validacionesCorrectas, bool esValidacion)
        {
            Dramerel.eFact.SDK.ServicioAdmonLicencia.ActualizaLicenciaValidacionResultado objResultado = new Dramerel.eFact.SDK.ServicioAdmonLicencia.ActualizaLicenciaValidacionResultado();

            Dramerel.eFact.SDK.ServicioAdmonLicencia.ServiceCFDValidator prAdmonLicencia = new Dramerel.eFact.SDK.ServicioAdmonLicencia.ServiceCFDValidator();
            prAdmonLicencia.Url = URLAzureDRAMERELServiceValidator;

            objResultado = prAdmonLicencia.ActualizaLicenciaValidacionSolicitud(rfc, validacionesARealizar, true, esValidacion, true, validacionesCorrectas, true, ConnectionString);

            return objResultado;

        }

        /// <summary>
        /// Records one validated document, given by RFC, series, folio and UUID, through the
        /// license service and returns its success flag.
        /// </summary>
        public static bool InsertaRegistroValidacion(string rfc, string serie, int folio, string uuid)
        {
            bool resultado = false;

            Dramerel.eFact.SDK.ServicioAdmonLicencia.ServiceCFDValidator prAdmonLicencia = new Dramerel.eFact.SDK.ServicioAdmonLicencia.ServiceCFDValidator();
            prAdmonLicencia.Url = URLAzureDRAMERELServiceValidator;

            bool esValido = true;

            // The esValido output is received but not returned; only resultado is passed back.
            prAdmonLicencia.InsertaRegistroValidacionSolicitud(rfc, serie, folio, true, uuid, ConnectionString, out resultado, out esValido);

            return resultado;
        }

        /// <summary>
        /// SMTP host and port read by SendLogMailExterno when it creates its client.
        /// </summary>
        public static string ServerMail { get => _serverSMTP; set => _serverSMTP = value; }
        public static int PuertoSMTP { get => _puertoSMTP; set => _puertoSMTP = value; }

        public static string userIdMail { get => _userIdMail; set => _userIdMail = value; }

        public static string MailFrom { get => _mailFrom; set => _mailFrom = value; }

        /// <summary>
        /// Must hold the encrypted password, since SendLogMailExterno decrypts it before use.
        /// </summary>
        public static string PasswordMail { get => _passwordMail; set => _passwordMail = value; }

        public static string ToMail { get => _toMail; set => _toMail = value; }

        public static string SubjectMail { get => _subjectMail; set => _subjectMail = value; }

        public static string BodyMail { get => _bodyMail; set => _bodyMail = value; }

        public static string ToMailGeneral { get => _toMailGeneral; set => _toMailGeneral = value; }

        public static string ToMailValidos { get => _toMailValidos; set => _toMailValidos = value; }

        public static string ToMailInvalidos { get => _toMailInvalidos; set => _toMailInvalidos = value; }

        public static string ToMailExternos { get => _toMailExternos; set => _toMailExternos = value; }

        public static string BodyMailGeneral { get => _bodyMailGeneral; set => _bodyMailGeneral = value; }

        public static string BodyMailValidos { get => _bodyMailValidos; set => _bodyMailValidos = value; }

        public static string BodyMailInvalidos { get => _bodyMailInvalidos; set => _bodyMailInvalidos = value; }

        public static string BodyMailExternosValidos { get => _bodyMailExternosValidos; set => _bodyMailExternosValidos = value; }

        public static string BodyMailExternosInvalidos { get => _bodyMailExternosInvalidos; set => _bodyMailExternosInvalidos = value; }

        public static string SubjectMailGeneral { get => _subjectMailGeneral; set => _subjectMailGeneral = value; }

        public static string SubjectMailValidos { get => _subjectMailValidos; set => _subjectMailValidos = value; }

        public static string SubjectMailInvalidos { get => _subjectMailInvalidos; set => _subjectMailInvalidos = value; }

        public static string SubjectMailExternosValidos { get => _subjectMailExternosValidos; set => _subjectMailExternosValidos = value; }

        public static string SubjectMailExternosInvalidos { get => _subjectMailExternosInvalidos; set => _subjectMailExternosInvalidos = value; }

        /// <summary>
        /// Sends an HTML mail with fixed sender, recipient and subject through a fixed SMTP host on
        /// port 587 with SSL, ignoring the configurable mail settings. It returns an empty string
        /// on success or an error text; send failures never throw.
        /// </summary>
        public static string SendLogMailInterno(string Body, string mailAttachmentPath, string nombreAttch = "")
        {
            System.Net.Mail.MailMessage objSend = BuildMessage("facturacion@vendor.example", "statistics@vendor.example", "Estadisticas de Validación CFD", Body, mailAttachmentPath, nombreAttch);

            objSend.IsBodyHtml = true;

            // Port 587 with EnableSsl performs STARTTLS on the submission port.
            System.Net.Mail.SmtpClient objClientSMTP = new System.Net.Mail.SmtpClient("smtp.gmail.com", 587);
            objClientSMTP.Credentials = new System.Net.NetworkCredential("facturacion@vendor.example", "<smtp-password>");
            objClientSMTP.EnableSsl = true;

            try
            {
                objClientSMTP.Send(objSend);
                return string.Empty;
            }
            catch (Exception ex)
            {
                // The inner exception is formatted with its full ToString, which includes its type
                // and stack trace.
                if (ex.InnerException != null)
                {
                    return String.Format("Error al enviar MailInterno: Inner Ex: {0}. Ex: {1}", ex.InnerException, ex.Message);
                }
                else
                {
                    return "Error al enviar MailInterno: " + ex.Message;
                }
            }

        }
        /// <summary>
        /// Sends an HTML mail through the configurable host, port and login, decrypting
        /// PasswordMail for the credential. It returns an empty string on success or an error text;
        /// only the send is inside the try, so errors while building the message or decrypting
        /// throw.
        /// </summary>
        public static string SendLogMailExterno(string fromMail, string mailTo, string mailSubject,
            string mailBody, string mailAttachmentPath, bool EnableSSL, string nombreAttch = "")
        {
            System.Net.Mail.MailMessage objSend = BuildMessage(fromMail, mailTo, mailSubject,
                mailBody, mailAttachmentPath, nombreAttch);

            System.Net.Mail.SmtpClient objClientSMTP = new System.Net.Mail.SmtpClient(ServerMail, PuertoSMTP);
            // PasswordMail is decrypted here, so a plain-text value assigned to it would not
            // produce the intended password.
            objClientSMTP.Credentials = new System.Net.NetworkCredential(userIdMail, Dramerel.eFact.SDK.Comun.Licencia.Decrypt(PasswordMail));
            objClientSMTP.EnableSsl = EnableSSL;
            objSend.IsBodyHtml = true;

            try
            {
                objClientSMTP.Send(objSend);
                return string.Empty;
            }
            catch (Exception ex)
            {
                if (ex.InnerException != null)
                {
                    return String.Format("Error al enviar MailExterno: Inner Ex: {0}. Ex: {1}", ex.InnerException, ex.Message);
                }
                else
                {
                    return "Error al enviar MailExterno: " + ex.Message;
                }
            }
        }

        /// <summary>
        /// Builds an HTML MailMessage. Recipients are separated by ';' and empty pieces are
        /// skipped, so a trailing ';' is accepted. A file is attached only when mailAttachmentPath
        /// is non-empty, and a null path throws at Equals.
        /// </summary>
        internal static System.Net.Mail.MailMessage BuildMessage(string mailFrom, string mailTo, string mailSubject, string mailBody, string mailAttachmentPath, string nombreAttch = "")
        {

            System.Net.Mail.MailMessage objSend = new System.Net.Mail.MailMessage
            {
                From = new System.Net.Mail.MailAddress(mailFrom)
            };

            // Each non-empty piece is passed to MailAddress as is; a piece with surrounding spaces
            // or a malformed address makes MailAddress throw FormatException.
            string[] lstRec = mailTo.Split(';');
            foreach (var item in lstRec)
            {
                if (!String.IsNullOrEmpty(item))
                {
                    objSend.To.Add(new System.Net.Mail.MailAddress(item));
                }
            }

            objSend.Subject = mailSubject;
            objSend.IsBodyHtml = true;

            if (!mailAttachmentPath.Equals(String.Empty))
            {
                // The attachment is always labeled text/plain whatever the file holds;
                // nombreAttch, when given, replaces the attachment's name.
                System.Net.Mail.Attachment adjunto = new System.Net.Mail.Attachment(mailAttachmentPath, "text/plain");
                if (nombreAttch != "") adjunto.Name = nombreAttch;
                objSend.Attachments.Add(adjunto);
            }

            objSend.Body = mailBody;

            return objSend;
        }

        /// <summary>
        /// Returns true only if every ';'-separated piece matches the pattern. Unlike BuildMessage,
        /// empty pieces count as failures: a single valid address followed by ';' yields an empty
        /// second piece and returns false, and an empty string returns false.
        /// </summary>
        public static bool validarEmail(String email)
        {
            bool isEmailOk = false;

            // The pattern is not anchored, so a piece matches if any part of it looks like an
            // address, even with extra text around it.
            String expr = "\\w+([-+.']\\w+)*@\\w+([-.]\\w+)*\\.\\w+([-.]\\w+)*";

            // The loop stops at the first failing piece; isEmailOk becomes true once a piece
            // matches.
            string[] lstRec = email.Split(';');
            foreach (var item in lstRec)
            {
                if (System.Text.RegularExpressions.Regex.IsMatch(item, expr))
                {
                    isEmailOk = true;
                }
                else
                {
                    return false;
                }
            }

            return isEmailOk;
        }

        #endregion

        #region Validación de sello

        /// <summary>
        /// Verifies the seal using the comprobante's own CadenaOriginal property, unlike the file
        /// and XML variants, which rebuild the cadena with the transform.
        /// </summary>
        public static bool ValidarSello(CFDI.Comprobante comprobante)
        {
            var certificado = comprobante.Certificado;
            var sello = comprobante.Sello;
            var cadenaOriginal = comprobante.CadenaOriginal;
            return ValidarSello(certificado, sello, cadenaOriginal);
        }

        /// <summary>
        /// Loads a CFDI file, reads the Certificado and Sello attributes of its root, regenerates
        /// the cadena with the 3.3 transform and checks the seal. A missing attribute throws
        /// NullReferenceException.
        /// </summary>
        public static bool ValidarSelloByFileName(string fileName)
        {
            XmlDocument doc = new XmlDocument();
            doc.Load(fileName);

            XmlElement root = doc.DocumentElement;
            string certificado = root.Attributes["Certificado"].Value;
            string sello = root.Attributes["Sello"].Value;
            // The cadena is rebuilt from the document's markup, so the check tests the seal
            // against the cadena this code derives, not against one stored in the file.
            string cadenaOriginal = GenerarCadenaOriginal(doc.InnerXml);

            doc = null;

            return ValidarSello(certificado, sello, cadenaOriginal);
        }

        /// <summary>
        /// Same check as ValidarSelloByFileName for XML held in a string.
        /// </summary>
        public static bool ValidarSelloByXML(string XmlString)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(XmlString);

            XmlElement root = doc.DocumentElement;
            string certificado = root.Attributes["Certificado"].Value;
            string sello = root.Attributes["Sello"].Value;
            string cadenaOriginal = GenerarCadenaOriginal(doc.InnerXml);

            doc = null;

            return ValidarSello(certificado, sello, cadenaOriginal);
        }

        /// <summary>
        /// Verifies a PKCS#1 v1.5 RSA signature over the SHA-256 digest of the UTF-8 cadena, using
        /// the public key of the base64 certificate. Invalid base64 throws FormatException; a
        /// mismatching seal returns false.
        /// </summary>
        private static bool ValidarSello(string certificado, string selloBase64, string cadenaOriginal)
        {
            byte[] sello = Convert.FromBase64String(selloBase64);

            var objNewCertificado = new System.Security.Cryptography.X509Certificates.X509Certificate2(
                                                            Convert.FromBase64String(certificado));
            // The public key is cast to RSACryptoServiceProvider; a key object of any other type
            // throws InvalidCastException.
            RSACryptoServiceProvider rsa = (RSACryptoServiceProvider)objNewCertificado.PublicKey.Key;
            HashAlgorithm algorithm = null;
            byte[] hashedData = null;
            var verified = false;

            algorithm = SHA256.Create();

            hashedData = algorithm.ComputeHash(System.Text.Encoding.UTF8.GetBytes(cadenaOriginal));
            // The SHA-256 OID tells VerifyHash which algorithm identifier to expect inside the
            // signature, matching the signing side in GeneraSelloSHA2.
            verified = rsa.VerifyHash(hashedData, CryptoConfig.MapNameToOID("SHA256"), sello);

            return verified;
        }

        #endregion

        /// <summary>
        /// Answer sent by the AceptacionORechazo methods; the requests carry the member name
        /// through ToString, not the numeric values 1 and 0.
        /// </summary>
        public enum RespuestaSolicitud
        {
            Aceptacion = 1,
            Rechazo = 0
        }

    }

    #endregion
}

// Stands in for the SOAP services the project's proxies call (PAX, Detecno, Facture Hoy, InvoiceOne,
// Solución Factible, ATEB, SAT ConsultaCFDIService, ATEB ValidaCFD, the SDK's licence service). A request is
// routed by its operation element (the first element in soap:Body) and, where two services share a name, by
// its path. Answers use SOAP 1.1 (1.2 when asked in 1.2); the response wrapper is "<op>Response" in the
// request operation's namespace. Arguments are read by local name, so the request namespace is free.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;

namespace ServicesStandIn
{
    static class Soap
    {
        const string DcNsDetecno = "http://schemas.datacontract.org/2004/07/PacDetecno.Stamped.Hsm.Domain.Interfaces.Services.Wcf";
        const string DcNsTimbrador = "http://schemas.datacontract.org/2004/07/Timbrador";
        const string DcNsSat = "http://schemas.datacontract.org/2004/07/Sat.Cfdi.Negocio.ConsultaCfdi.Servicio";
        const string DcNsLicencia = "http://schemas.datacontract.org/2004/07/ServicioAdmonLicencia";

        class Call
        {
            public XmlElement Op, Header;
            public string Name, Ns, Path;
            public bool V12;
            public string Arg(string name) => Op.ChildNodes.OfType<XmlElement>().FirstOrDefault(e => e.LocalName.Equals(name, StringComparison.OrdinalIgnoreCase))?.InnerText;
            public string At(int i) => Op.ChildNodes.OfType<XmlElement>().ElementAtOrDefault(i)?.InnerText;
            public string Head(string name) => Header?.GetElementsByTagName("*").OfType<XmlElement>().FirstOrDefault(e => e.LocalName.Equals(name, StringComparison.OrdinalIgnoreCase))?.InnerText;
            public string Bytes(int i) { var t = At(i); return t == null ? null : Encoding.UTF8.GetString(Convert.FromBase64String(t.Trim())); }
        }

        static string E(object v) => v is bool ? ((bool)v ? "true" : "false") : SecurityElement.Escape(v?.ToString() ?? "");
        static string El(string name, object v) => v == null ? "" : "<" + name + ">" + E(v) + "</" + name + ">";

        static Resp Envelope(Call c, string body, string header = null, int status = 200)
        {
            string ns = c.V12 ? "http://www.w3.org/2003/05/soap-envelope" : "http://schemas.xmlsoap.org/soap/envelope/";
            return new Resp(status, c.V12 ? "application/soap+xml; charset=utf-8" : "text/xml; charset=utf-8",
                "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"" + ns + "\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\">" +
                (header == null ? "" : "<soap:Header>" + header + "</soap:Header>") + "<soap:Body>" + body + "</soap:Body></soap:Envelope>");
        }

        // <opResponse xmlns="ns"><resultName>inner</resultName></opResponse>: ASMX/WCF document-literal style.
        static Resp Result(Call c, string inner, string resultNs = null, string header = null) =>
            Envelope(c, "<" + c.Name + "Response xmlns=\"" + c.Ns + "\"><" + c.Name + "Result" + (resultNs == null ? "" : " xmlns:a=\"" + resultNs + "\" xmlns:i=\"http://www.w3.org/2001/XMLSchema-instance\"")
                + ">" + inner + "</" + c.Name + "Result></" + c.Name + "Response>", header);

        static Resp Fault(Call c, string msg) => Envelope(c, c.V12
            ? "<soap:Fault><soap:Code><soap:Value>soap:Receiver</soap:Value></soap:Code><soap:Reason><soap:Text xml:lang=\"es\">" + E(msg) + "</soap:Text></soap:Reason></soap:Fault>"
            : "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" + E(msg) + "</faultstring></soap:Fault>", null, 500);

        public static Resp Handle(Req r)
        {
            var d = new XmlDocument { XmlResolver = null };
            d.LoadXml(r.Body);
            var env = d.DocumentElement;
            var body = env.ChildNodes.OfType<XmlElement>().First(e => e.LocalName == "Body");
            var c = new Call
            {
                Op = body.ChildNodes.OfType<XmlElement>().First(), Header = env.ChildNodes.OfType<XmlElement>().FirstOrDefault(e => e.LocalName == "Header"),
                V12 = env.NamespaceURI == "http://www.w3.org/2003/05/soap-envelope", Path = r.Path
            };
            c.Name = c.Op.LocalName; c.Ns = c.Op.NamespaceURI;
            try { return Dispatch(c); }
            catch (FormatException ex) { return Fault(c, "Argumento mal formado: " + ex.Message); }
            catch (XmlException ex) { return Fault(c, "XML mal formado: " + ex.Message); }
        }

        static Resp Dispatch(Call c)
        {
            switch (c.Name)
            {
                case "fnEnviarXML": return Pax(c);
                case "TimbrarCfdi": case "CancelacionCfdiConXML": case "CancelarCfdi": case "ConsultarEstatusCancelacion":
                case "RecuperarTfd": case "RecuperarAcuseEnvio": case "ObtenerHoraServidor": return Detecno(c);
                case "EmitirTimbrar": return FactureHoy(c);
                case "ObtenerCFDI": case "ObtenerCFDIPrueba": case "ObtenerTFD": case "ObtenerTFDPrueba": case "obtenerCFDIconReferencia":
                case "recuperaComprobanteXML": case "cancelaCFDI": case "cancelaCFDI_PEM": case "cancelaCFDIPruebas": case "cancelaSAT":
                case "cancelaSATPruebas": case "obtieneNumeroCertificadoPAC": case "obtieneFecha": return InvoiceOne(c);
                case "timbrar": case "timbrarBase64": return SolucionFactible(c);
                case "cancelarAsincrono": case "getStatusCancelacionAsincrona": return SolucionFactibleCancelacion(c);
                case "GeneraTimbre": case "GeneraTimbreRec": return AtebTimbrado(c);
                case "CancelaCFDIs": case "ConsultaRelacionados": case "PeticionesPendientes": case "AceptacionRechazo": case "ConsultaVigencia": return AtebCancelacion(c);
                case "Consulta": return SatConsulta(c);
                case "validaCFD": return Result(c, E(Pac.Validar(c.Bytes(0))));
                case "ValidarLicenciaCFDSolicitud": case "ActualizaLicenciaValidacionSolicitud": case "InsertaRegistroValidacionSolicitud": return Licencia(c);
            }
            return Fault(c, "Operación no atendida por el stand-in: " + c.Name);
        }

        static bool NoCred(string user, string pass) => string.IsNullOrWhiteSpace(user) || string.IsNullOrWhiteSpace(pass);

        static string NoDecl(string xml) => Regex.Replace(xml, "^\\s*<\\?xml[^>]*\\?>\\s*", "");

        // PAX (PAX.vb, PaxPruebas/mx.Pax wcfRecepcionASMX), action "<ns>/fnEnviarXML", ns as the proxy declares
        // (test: https://test.paxfacturacion.com.mx:453). fnEnviarXML(psComprobante, psTipoDocumento, pnId_Estructura,
        // sNombre, sContraseña, sVersion) -> fnEnviarXMLResult: the stamped CFDI without XML declaration, or error text.
        static Resp Pax(Call c)
        {
            string xml = c.Arg("psComprobante") ?? c.At(0), ver = c.Arg("sVersion") ?? c.At(5), err = null;
            Stamp s = null;
            // Any non-empty name and password pass here, with no account check such as the
            // imitated stamping service makes.
            if (NoCred(c.Arg("sNombre") ?? c.At(3), c.At(4))) err = "Error 101: Usuario o contraseña incorrectos.";
            else if (ver != "3.3" && ver != "4.0") err = "Error 102: Versión no soportada: " + ver;
            else
            {
                s = Pac.Timbrar(xml, out err);
                if (err != null) err = "Error " + err;
                else if (s.Version == "1.1" && !Regex.IsMatch(xml, "Version=\"" + Regex.Escape(ver) + "\"")) { err = "Error 102: sVersion " + ver + " no corresponde al comprobante."; }
            }
            return Result(c, E(err ?? NoDecl(s.Xml)));
        }

        // Detecno (Detecno_PAC.vb; WCF basicHttpBinding, contract IDetecnoPac, ns http://tempuri.org/, action
        // http://tempuri.org/IDetecnoPac/<op>). TimbrarCfdi(usuario, password, cfdi[, origen]) -> Xml with XmlTfd (the TFD
        // fragment), CoTfd, Uuid, Success; CancelacionCfdiConXML(usuario, password, rfcEmisor, xmlCancelacion) and
        // CancelarCfdi(usuario, password, rfcEmisor, uuid) -> AcuseCanc, EstatusCanc (201/202/203/205); ConsultarEstatus-
        // Cancelacion -> EstatusCanc (Vigente/Cancelado/En proceso/No Encontrado); RecuperarTfd(usuario, password, docId,
        // uuid) -> XmlRecuperacion; RecuperarAcuseEnvio(usuario, password, uuid); ObtenerHoraServidor. Members go in
        // data-contract (alphabetical) order, in the 2025 contracts' namespace, or Timbrador's for the requests of the
        // old contract (TimbrarCfdi without origen, CancelarCfdi, ConsultarEstatusCancelacion).
        static Resp Detecno(Call c)
        {
            bool old = c.Name == "CancelarCfdi" || c.Name == "ConsultarEstatusCancelacion" || c.Name == "TimbrarCfdi" && c.Arg("origen") == null;
            var m = new SortedDictionary<string, object>(StringComparer.Ordinal);
            // Credentials are only tested for being non-blank and no account is looked up, unlike
            // the service imitated, which authenticates them.
            if (c.Name != "ObtenerHoraServidor" && NoCred(c.Arg("usuario"), c.Arg("password")))
            { m["ErrCode"] = "101"; m["ErrDesc"] = "Usuario o contraseña incorrectos."; m["Msg"] = "Error de autenticación"; m["Success"] = false; }
            else switch (c.Name)
                {
                    case "TimbrarCfdi":
                        string err; var s = Pac.Timbrar(c.Arg("cfdi"), out err);
                        if (err != null) { m["ErrCode"] = err.Substring(0, 3); m["ErrDesc"] = err; m["Msg"] = "El comprobante no fue timbrado"; m["Success"] = false; }
                        else { m["CoTfd"] = s.Cadena; m["Comprobante"] = s.Xml; m["DocId"] = s.TrackId; m["Msg"] = "Timbrado exitoso"; m["Success"] = true; m["Uuid"] = s.Uuid; m["XmlTfd"] = s.Tfd; }
                        break;
                    case "CancelacionCfdiConXML": case "CancelarCfdi":
                        List<string> uuids; string rfc = c.Arg("rfcEmisor"); bool firma = true;
                        if (c.Name == "CancelarCfdi") uuids = new List<string> { c.Arg("uuid") };
                        else { string r2; uuids = Pac.LeerSolicitud(Pac.Load(c.Arg("xmlCancelacion")), out r2, out firma); }
                        if (!firma) { m["EstatusCanc"] = "302"; m["ErrCode"] = "302"; m["ErrDesc"] = "Sello mal formado o inválido."; m["Success"] = false; break; }
                        List<KeyValuePair<string, string>> codes;
                        m["AcuseCanc"] = Pac.CancelarVarios(uuids, rfc, out codes);
                        m["EstatusCanc"] = codes.Count > 0 ? codes[0].Value : "205";
                        m["Success"] = codes.Count > 0 && codes.All(k => k.Value == "201");
                        m["Msg"] = (bool)m["Success"] ? "Solicitud de cancelación aceptada" : "Solicitud de cancelación no aceptada: " + string.Join(", ", codes.Select(k => k.Key + " " + k.Value));
                        break;
                    case "ConsultarEstatusCancelacion":
                        var st = Pac.Find(c.Arg("uuid"));
                        m["EstatusCanc"] = st == null ? "No Encontrado" : st.EstatusCanc == "En proceso" ? "En proceso" : st.Estado;
                        m["Msg"] = st?.EstatusCanc ?? "UUID no existe"; m["Success"] = st != null;
                        break;
                    case "RecuperarTfd": case "RecuperarAcuseEnvio":
                        var rs = Pac.Find(c.Arg("uuid"));
                        if (rs == null) { m["ErrCode"] = "404"; m["ErrDesc"] = "No existe un timbre con el UUID " + c.Arg("uuid"); m["Msg"] = "No encontrado"; m["Success"] = false; break; }
                        m["Msg"] = "Recuperado"; m["Success"] = true;
                        if (c.Name == "RecuperarTfd") { m["Comprobante"] = rs.Xml; m["XmlTfd"] = rs.Tfd; }
                        else { m["HashTfd"] = Convert.ToBase64String(System.Security.Cryptography.SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes(rs.Tfd))); m["Uuid"] = rs.Uuid; m["XmlAcuseEnvio"] = rs.Acuse; }
                        break;
                    case "ObtenerHoraServidor":
                        m["ServerTime"] = DateTime.UtcNow.AddHours(-6).ToString("yyyy-MM-ddTHH:mm:ss"); m["Success"] = true;
                        break;
                }
            return Result(c, string.Concat(m.Select(k => El("a:" + k.Key, k.Value))), old ? DcNsTimbrador : DcNsDetecno);
        }

        // Facture Hoy (FacturehoyClass.vb; JAX-WS style, any ns). EmitirTimbrar(usuario, contrasenia, idServicio, xml
        // base64) -> <ns2:EmitirTimbrarResponse><return> with unqualified children cadenaOriginal, fechaHoraTimbrado,
        // folioUDDI, isError, message, selloDigitalEmisor, selloDigitalTimbreSAT, xml (base64 stamped CFDI); on a
        // rejection only isError=true and message.
        static Resp FactureHoy(Call c)
        {
            string err = null; Stamp s = null;
            // The first two arguments only need to be non-blank; the imitated service checks them
            // against an account.
            if (NoCred(c.At(0), c.At(1))) err = "101 - Usuario o contraseña inválidos.";
            else s = Pac.Timbrar(c.Bytes(3), out err);
            string inner = err != null ? El("isError", true) + El("message", err)
                : El("cadenaOriginal", s.Cadena) + El("fechaHoraTimbrado", s.Fecha) + El("folioUDDI", s.Uuid) + El("isError", false) + El("message", "Timbrado exitoso")
                  + El("selloDigitalEmisor", s.Sello) + El("selloDigitalTimbreSAT", Regex.Match(s.Tfd, "SelloSAT=\"([^\"]*)\"").Groups[1].Value) + El("xml", Convert.ToBase64String(Encoding.UTF8.GetBytes(s.Xml)));
            return Envelope(c, "<ns2:" + c.Name + "Response xmlns:ns2=\"" + c.Ns + "\"><return>" + inner + "</return></ns2:" + c.Name + "Response>");
        }

        // InvoiceOne (Invoice.vb, mx.invoiceone.TimbreCFDI; ASMX, ns http://tempuri.org/, action http://tempuri.org/<op>).
        // ObtenerCFDI(Prueba)/obtenerCFDIconReferencia/recuperaComprobanteXML -> IOAcuseTimbradoCfdi <Xml> stamped CFDI;
        // ObtenerTFD(Prueba) -> <Xml> the TFD alone; cancelaCFDI*/cancelaSAT* (listaUuid <guid>s, or xmlPeticionSAT) ->
        // IOAcuseCancelacion <Acuse> signed SAT acuse, <Estatus> EnumCancelado name of the first UUID (NoVerificado when
        // pfxBase64 does not open with contrasenaPfx, CSDEmisorNoCorrespondeRFC when its certificate is not rfcEmisor's);
        // obtieneNumeroCertificadoPAC, obtieneFecha -> string. Errors are SOAP faults.
        static Resp InvoiceOne(Call c)
        {
            if (c.Name == "obtieneNumeroCertificadoPAC") return Result(c, Pac.NoCertificadoSAT);
            if (c.Name == "obtieneFecha") return Result(c, DateTime.UtcNow.AddHours(-6).ToString("yyyy-MM-ddTHH:mm:ss"));
            // Any non-blank user and password reach the operation here, whereas the imitated
            // service faults on credentials it does not know.
            if (NoCred(c.At(0), c.At(1))) return Fault(c, "Usuario o contraseña incorrectos.");
            if (c.Name.StartsWith("cancela"))
            {
                string rfc = c.Arg("rfcEmisor"); bool firma = true; List<string> uuids;
                if (c.Name.StartsWith("cancelaSAT")) uuids = Pac.LeerSolicitud(Pac.Load(c.Arg("xmlPeticionSAT")), out rfc, out firma);
                else
                {
                    if (c.Arg("pfxBase64") != null)
                    {
                        System.Security.Cryptography.X509Certificates.X509Certificate2 pfx;
                        try { pfx = new System.Security.Cryptography.X509Certificates.X509Certificate2(Convert.FromBase64String(c.Arg("pfxBase64")), c.Arg("contrasenaPfx")); }
                        catch (Exception) { return Result(c, El("Estatus", "NoVerificado")); }
                        if (string.IsNullOrEmpty(rfc) || pfx.Subject.IndexOf(rfc.Trim(), StringComparison.OrdinalIgnoreCase) < 0) return Result(c, El("Estatus", "CSDEmisorNoCorrespondeRFC"));
                    }
                    uuids = c.Op.ChildNodes.OfType<XmlElement>().First(e => e.LocalName == "listaUuid").ChildNodes.OfType<XmlElement>().Select(e => e.InnerText.Trim()).ToList();
                }
                if (!firma) return Result(c, El("Estatus", "SelloDelEmisorInvalido"));
                List<KeyValuePair<string, string>> codes;
                string acuse = Pac.CancelarVarios(uuids, rfc, out codes);
                string code = codes.Count > 0 ? codes[0].Value : "205";
                return Result(c, El("Acuse", acuse) + El("Estatus", code == "201" ? "Cancelado" : code == "202" ? "PreviamenteCancelado" : code == "203" ? "NoCorrespondeAlEmisor" : "UUIDNoExiste"));
            }
            string err = null; Stamp s;
            if (c.Name == "recuperaComprobanteXML") { s = Pac.Recuperar(c.Arg("xml")); if (s == null) err = "No existe un timbre para el comprobante."; }
            else s = Pac.Timbrar(c.Arg("xmlComprobante"), out err);
            if (err != null) return Fault(c, err);
            return Result(c, El("Xml", c.Name.StartsWith("ObtenerTFD") ? s.Tfd : s.Xml));
        }

        // Solución Factible timbrado (SolucionFactible.vb; Axis2, ns http://timbrado.ws.cfdi.solucionfactible.com, action
        // urn:timbrar). timbrar(usuario, password, cfdi base64, zip) / timbrarBase64 -> <ns:return> CFDICertificacion with
        // children in <ns>/xsd: mensaje, resultados (CFDIResultadoCertificacion: cadenaOriginal, certificadoSAT,
        // cfdiTimbrado, fechaTimbrado, mensaje, qrCode, selloSAT, status, uuid, versionTFD), status (200, or 401 / 3xx).
        static Resp SolucionFactible(Call c)
        {
            string x = "ax:", inner;
            // Usuario and password are only tested for being non-blank, not authenticated as by
            // the imitated service.
            if (NoCred(c.Arg("usuario"), c.Arg("password"))) inner = El(x + "mensaje", "Usuario o contraseña inválidos") + El(x + "status", 401);
            else
            {
                string xml = c.Bytes(2), err; var s = Pac.Timbrar(xml, out err);
                string res = err != null ? El(x + "mensaje", err) + El(x + "status", err.Substring(0, 3))
                    : El(x + "cadenaOriginal", s.Cadena) + El(x + "certificadoSAT", Pac.NoCertificadoSAT) + El(x + "cfdiTimbrado", Convert.ToBase64String(Encoding.UTF8.GetBytes(s.Xml)))
                      + El(x + "fechaTimbrado", s.Fecha) + El(x + "mensaje", "Comprobante timbrado satisfactoriamente") + El(x + "selloSAT", Regex.Match(s.Tfd, "SelloSAT=\"([^\"]*)\"").Groups[1].Value)
                      + El(x + "status", 200) + El(x + "uuid", s.Uuid) + El(x + "versionTFD", s.Version);
                inner = El(x + "mensaje", err == null ? "Proceso de timbrado exitoso" : "Ningún comprobante timbrado") + "<ax:resultados>" + res + "</ax:resultados>" + El(x + "status", 200);
            }
            return Envelope(c, "<ns:" + c.Name + "Response xmlns:ns=\"" + c.Ns + "\"><ns:return xmlns:ax=\"" + c.Ns + "/xsd\">" + inner + "</ns:return></ns:" + c.Name + "Response>");
        }

        // Solución Factible cancelación (FenbeLix Form1.vb; ns http://ws.cfdi.solucionfactible.com, action urn:<op>).
        // cancelarAsincrono(usuario, password, uuid "UUID|motivo|folioSustitucion", rfcEmisor, emailRespuesta, derCertCSD,
        // derKeyCSD, contrasenaCSD, properties) -> <ns:return> CancelacionAsincronoResponse (<ns>/xsd: mensaje, status):
        // 200 for a stamped UUID of that issuer (the transactionId is the UUID), else 202/203/205, 305 (certificate),
        // 306 (the key does not open with contrasenaCSD or is not the certificate's) or 401.
        // getStatusCancelacionAsincrona(usuario, password, transactionId, properties) -> StatusCancelacionResponse
        // (acuseSat base64, mensaje, status 200 / 205).
        static Resp SolucionFactibleCancelacion(Call c)
        {
            string x = "ax:", inner;
            // As in timbrado, any non-blank usuario and password are accepted rather than
            // authenticated.
            if (NoCred(c.Arg("usuario"), c.Arg("password"))) inner = El(x + "mensaje", "Usuario o contraseña inválidos") + El(x + "status", 401);
            else if (c.Name == "cancelarAsincrono")
            {
                string uuid = (c.Arg("uuid") ?? "").Split('|')[0].Trim();
                string code;
                System.Security.Cryptography.X509Certificates.X509Certificate2 cer = null;
                try { cer = new System.Security.Cryptography.X509Certificates.X509Certificate2(Convert.FromBase64String(c.Arg("derCertCSD") ?? "")); code = null; }
                catch (Exception) { code = "305"; }
                if (code == null && !Pac.EsLlaveDe(cer, c.Arg("derKeyCSD"), c.Arg("contrasenaCSD"))) code = "306";
                code = code ?? Pac.Cancelar(uuid, c.Arg("rfcEmisor"));
                if (code == "201") Pac.SetAcuse(uuid, Pac.Acuse(c.Arg("rfcEmisor"), new[] { new KeyValuePair<string, string>(uuid.ToUpperInvariant(), "201") }));
                inner = El(x + "mensaje", code == "201" ? "Solicitud de cancelación recibida. transactionId: " + uuid.ToUpperInvariant()
                    : code == "202" ? "UUID previamente cancelado" : code == "203" ? "UUID no corresponde al emisor" : code == "305" ? "Certificado CSD inválido"
                    : code == "306" ? "La llave privada del CSD no abre con su contraseña o no corresponde al certificado" : "UUID no existe")
                    + El(x + "status", code == "201" ? "200" : code);
            }
            else
            {
                var s = Pac.Find(c.Arg("transactionId"));
                inner = s == null ? El(x + "mensaje", "Transacción no encontrada") + El(x + "status", 205)
                    : El(x + "acuseSat", Convert.ToBase64String(Encoding.UTF8.GetBytes(s.Acuse))) + El(x + "mensaje", s.Estado + (s.EstatusCanc.Length > 0 ? " - " + s.EstatusCanc : "")) + El(x + "status", 200);
            }
            return Envelope(c, "<ns:" + c.Name + "Response xmlns:ns=\"" + c.Ns + "\"><ns:return xmlns:ax=\"" + c.Ns + "/xsd\">" + inner + "</ns:return></ns:" + c.Name + "Response>");
        }

        // ATEB timbrado (SDK eFact.cs: PAC.Ateb.Timbrado3.wsTimbrado, CFDIRecupera3.wsTimbradoRec, PAC.Pruebas.Cancelacion-
        // Timbrado; ASMX, any ns, action "<ns>/<op>"). Header in: AuthenticationHeader {UserName, Password}. GeneraTimbre(
        // byte[] CFDI) stamps; GeneraTimbreRec(byte[] CFDI) recovers the stamp of that CFDI (by its TFD UUID or its seal);
        // Result: Response {Timbre: TFD xml} on success, {Error {Codigo, Descripcion}}
        // otherwise. Header out: ResponseHeader {trackId, RequestDateTime, IPCaller, ClienteId, Estatus (1 ok, 0 error),
        // ID, Detail, Ambiente}, all in the request's ns.
        static Resp AtebTimbrado(Call c)
        {
            string user = c.Head("UserName"), err = null; Stamp s = null;
            // The AuthenticationHeader values only need to be non-blank; the imitated service
            // authenticates them against an account.
            if (NoCred(user, c.Head("Password"))) err = "101 - Usuario o contraseña incorrectos.";
            else if (c.Name == "GeneraTimbre") s = Pac.Timbrar(c.Bytes(0), out err);
            else
            {
                s = Pac.Recuperar(c.Bytes(0));
                if (s == null) err = "404 - No existe un timbre para el comprobante solicitado.";
            }
            string header = "<ResponseHeader xmlns=\"" + c.Ns + "\">" + El("trackId", s?.TrackId ?? Guid.NewGuid().ToString("N")) + El("RequestDateTime", DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss"))
                + El("IPCaller", "127.0.0.1") + El("ClienteId", user ?? "") + El("Estatus", err == null ? 1 : 0) + El("ID", s?.Uuid ?? "") + El("Detail", err ?? "Timbre generado")
                + El("Ambiente", c.Path.Contains("develop") || c.Path.Contains("prueba") ? "Pruebas" : "Produccion") + "</ResponseHeader>";
            return Result(c, err == null ? El("Timbre", s.Tfd) : "<Error>" + El("Codigo", err.Substring(0, 3)) + El("Descripcion", err) + "</Error>", null, header);
        }

        // ATEB cancelación (SDK eFact.cs; ASMX, any ns, header AuthenticationHeader {UserName, Password}).
        // Path .../cancelacfdi/WS_Cancela.asmx: CancelaCFDIs(byte[] signed SAT Cancelacion) -> string: SAT's signed acuse
        // (<Folios><UUID/><EstatusUUID>201|202|203|205</EstatusUUID></Folios>, or CodEstatus="302" for a bad signature).
        // Other paths (CancelacionServices[New]/CancelacionServices.asmx): CancelacionServiceResponse {CodigoError,
        // Mensaje, XmlAcuseSAT} (CodigoError empty when every folio got 201) for CancelaCFDIs, ConsultaRelacionados(byte[]
        // PeticionConsultaRelacionados), PeticionesPendientes(rfcReceptor), AceptacionRechazo(byte[]
        // SolicitudAceptacionRechazo with Folios/UUID + Respuesta Aceptacion|Rechazo); ConsultaVigencia(rfcEmisor,
        // rfcReceptor, total, uuid) -> ConsultaVigenciaResp {CodigoError, Mensaje, CodigoEstatus, Estado, EsCancelable,
        // EstatusCancelacion, intEstatus (0 no encontrado, 1 vigente, 2 cancelado), FechaConsulta}.
        static Resp AtebCancelacion(Call c)
        {
            bool legacy = c.Path.Contains("ws_cancela");
            // Any non-blank UserName and Password in the header pass, unlike the imitated
            // cancellation service, which authenticates them.
            if (NoCred(c.Head("UserName"), c.Head("Password")))
                return legacy ? Fault(c, "Usuario o contraseña incorrectos.") : Result(c, El("CodigoError", "101") + El("Mensaje", "Usuario o contraseña incorrectos."));
            string codigo = "", mensaje = "", acuse = "";
            if (c.Name == "ConsultaVigencia")
            {
                string uuid = c.Arg("uuid") ?? c.At(3);
                var st = Pac.Estatus(uuid, c.At(0), c.At(1), c.At(2));
                return Result(c, El("CodigoError", st[1] == "No Encontrado" ? "602" : "") + El("Mensaje", st[0]) + El("CodigoEstatus", st[0]) + El("Estado", st[1]) + El("EsCancelable", st[2])
                    + El("EstatusCancelacion", st[3]) + El("intEstatus", st[1] == "Vigente" ? 1 : st[1] == "Cancelado" ? 2 : 0) + El("FechaConsulta", DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss")));
            }
            if (c.Name == "PeticionesPendientes")
            {
                string rfc = c.At(0);
                var pend = Pac.All().Where(s => s.EstatusCanc == "En proceso" && s.Receptor.Equals(rfc, StringComparison.OrdinalIgnoreCase)).ToList();
                acuse = "<AcusePeticionesPendientes xmlns=\"" + Pac.NsCancela + "\" RfcReceptor=\"" + E(rfc) + "\" CodEstatus=\"" + (pend.Count > 0 ? "1100" : "1101") + "\">"
                    + string.Concat(pend.Select(s => El("UUID", s.Uuid))) + "</AcusePeticionesPendientes>";
                if (pend.Count == 0) { codigo = "1101"; mensaje = "No existen peticiones de cancelación pendientes para el receptor."; }
                return Result(c, El("CodigoError", codigo) + El("Mensaje", mensaje) + El("XmlAcuseSAT", acuse));
            }
            XmlDocument d;
            try { d = Pac.Load(c.Bytes(0)); }
            catch (XmlException ex) { return legacy ? Result(c, E("<Acuse xmlns=\"" + Pac.NsCancela + "\" CodEstatus=\"301\"/>")) : Result(c, El("CodigoError", "301") + El("Mensaje", "XML mal formado. " + ex.Message)); }
            string rfcSol; bool firma;
            var uuids = Pac.LeerSolicitud(d, out rfcSol, out firma);
            if (!firma)
                return legacy ? Result(c, E(Pac.Acuse(rfcSol, new KeyValuePair<string, string>[0], "302"))) : Result(c, El("CodigoError", "302") + El("Mensaje", "Sello mal formado o inválido."));
            if (c.Name == "CancelaCFDIs")
            {
                List<KeyValuePair<string, string>> codes;
                acuse = Pac.CancelarVarios(uuids, rfcSol, out codes);
                if (legacy) return Result(c, E(acuse));
                var bad = codes.FirstOrDefault(k => k.Value != "201");
                if (codes.Count == 0) { codigo = "301"; mensaje = "La solicitud no contiene folios."; }
                else if (bad.Key != null)
                {
                    codigo = bad.Value;
                    mensaje = bad.Key + ": " + (bad.Value == "202" ? "UUID previamente cancelado" : bad.Value == "203" ? "UUID no corresponde al emisor" : "UUID no existe");
                }
            }
            else if (c.Name == "ConsultaRelacionados")
            {
                string uuid = d.DocumentElement.GetAttribute("Uuid");
                var s = Pac.Find(uuid);
                if (s == null) { codigo = "2003"; mensaje = "El folio fiscal no existe."; }
                var hijos = Pac.All().Where(h => h.Relacionados.Split(',').Contains(uuid, StringComparer.OrdinalIgnoreCase)).ToList();
                var padres = s == null ? new List<Stamp>() : s.Relacionados.Split(',').Select(Pac.Find).Where(p => p != null).ToList();
                acuse = "<ConsultaRelacionados xmlns=\"" + Pac.NsCancela + "\" UuidConsultado=\"" + E(uuid) + "\" Resultado=\"" + (s == null ? "Clave: 2003 El folio fiscal no existe."
                    : hijos.Count + padres.Count > 0 ? "Clave: 2000 Existen cfdi relacionados al folio fiscal." : "Clave: 2001 No existen cfdi relacionados al folio fiscal.") + "\">"
                    + string.Concat(padres.Select(p => "<UuidsRelacionadosPadres Uuid=\"" + p.Uuid + "\" RfcEmisor=\"" + E(p.Emisor) + "\" RfcReceptor=\"" + E(p.Receptor) + "\"/>"))
                    + string.Concat(hijos.Select(h => "<UuidsRelacionadosHijos Uuid=\"" + h.Uuid + "\" RfcEmisor=\"" + E(h.Emisor) + "\" RfcReceptor=\"" + E(h.Receptor) + "\"/>"))
                    + "</ConsultaRelacionados>";
            }
            else
            {
                var folios = d.GetElementsByTagName("*").OfType<XmlElement>().Where(e => e.LocalName == "Folios").ToList();
                var res = folios.Select(f =>
                {
                    string u = f.ChildNodes.OfType<XmlElement>().FirstOrDefault(e => e.LocalName == "UUID")?.InnerText.Trim();
                    string resp = f.ChildNodes.OfType<XmlElement>().FirstOrDefault(e => e.LocalName == "Respuesta")?.InnerText.Trim() ?? "";
                    return new[] { u, Pac.Responder(u, rfcSol, resp.StartsWith("Acept", StringComparison.OrdinalIgnoreCase)), resp };
                }).ToList();
                acuse = "<AcuseAceptacionRechazo xmlns=\"" + Pac.NsCancela + "\" RfcReceptor=\"" + E(rfcSol) + "\" CodEstatus=\"1000\" Fecha=\"" + DateTime.UtcNow.AddHours(-6).ToString("yyyy-MM-ddTHH:mm:ss") + "\">"
                    + string.Concat(res.Select(f => "<Folios>" + El("UUID", f[0]) + El("EstatusUUID", f[1]) + El("Respuesta", f[2]) + "</Folios>")) + "</AcuseAceptacionRechazo>";
                var bad = res.FirstOrDefault(f => f[1] != "1000");
                if (res.Count == 0) { codigo = "301"; mensaje = "La solicitud no contiene folios."; }
                else if (bad != null)
                {
                    codigo = bad[1];
                    mensaje = bad[0] + ": " + (bad[1] == "1001" ? "No existen peticiones de cancelación en espera de respuesta para el UUID" : bad[1] == "1002" ? "Ya se recibió una respuesta para la petición de cancelación del UUID"
                        : bad[1] == "1003" ? "El RFC no corresponde al receptor del UUID" : "El UUID no existe");
                }
            }
            return Result(c, El("CodigoError", codigo) + El("Mensaje", mensaje) + El("XmlAcuseSAT", acuse));
        }

        // SAT ConsultaCFDIService (SDK ConsultaQRSAT; ns http://tempuri.org/, action http://tempuri.org/IConsultaCFDIService/
        // Consulta). Consulta(expresionImpresa "?re=..&rr=..&tt=..&id=..") -> ConsultaResult (Acuse, children in
        // Sat.Cfdi.Negocio.ConsultaCfdi.Servicio data-contract ns): CodigoEstatus, EsCancelable, Estado (Vigente, Cancelado,
        // No Encontrado), EstatusCancelacion, ValidacionEFOS.
        static Resp SatConsulta(Call c)
        {
            // Parameters split on "&" but not on "&amp;", which stands for an "&" inside an RFC.
            var q = Regex.Split((c.At(0) ?? "").Trim().TrimStart('?'), "&(?!amp;)").Select(kv => kv.Split(new[] { '=' }, 2)).Where(kv => kv.Length == 2)
                .GroupBy(kv => kv[0].Trim().ToLowerInvariant()).ToDictionary(g => g.Key, g => System.Net.WebUtility.HtmlDecode(g.First()[1]).Trim());
            Func<string, string> p = k => q.ContainsKey(k) ? q[k] : null;
            var st = Pac.Estatus(p("id"), p("re"), p("rr"), p("tt"));
            string a = "a:";
            return Result(c, El(a + "CodigoEstatus", st[0]) + El(a + "EsCancelable", st[2]) + El(a + "Estado", st[1]) + El(a + "EstatusCancelacion", st[3]) + El(a + "ValidacionEFOS", "200"),
                DcNsSat);
        }

        // SDK licence/statistics service ServiceCFDValidator (SDK ValidarLicenciaValidacion, ActualizaLicenciaValidacion,
        // InsertaRegistroValidacion; ns http://tempuri.org/, action http://tempuri.org/IServiceCFDValidator/<op>).
        // The licence answers always refuse: ValidarLicenciaCFDSolicitud / ActualizaLicenciaValidacionSolicitud ->
        // <opResult> in data-contract ns ServicioAdmonLicencia {EsValida false, Mensaje, NumDisponibles 0, NumRealizadas}.
        // InsertaRegistroValidacionSolicitud records the statistic -> InsertaRegistroValidacionSolicitudResult true.
        static readonly Dictionary<string, int> registros = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
        static Resp Licencia(Call c)
        {
            string rfc = c.Op.ChildNodes.OfType<XmlElement>().FirstOrDefault(e => e.LocalName.ToLowerInvariant().Contains("rfc"))?.InnerText ?? "";
            int n;
            lock (registros)
            {
                registros.TryGetValue(rfc, out n);
                if (c.Name == "InsertaRegistroValidacionSolicitud") registros[rfc] = ++n;
            }
            if (c.Name == "InsertaRegistroValidacionSolicitud") return Result(c, "true");
            string a = "a:";
            return Result(c, El(a + "EsValida", false) + El(a + "Mensaje", "Licencia inválida: el RFC " + rfc + " no tiene validaciones contratadas.") + El(a + "NumDisponibles", 0) + El(a + "NumRealizadas", n),
                DcNsLicencia);
        }
    }
}

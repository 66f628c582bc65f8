// Stands in for the work a PAC and SAT do behind their web services: it stamps a sealed CFDI 3.2/3.3/4.0
// with a TimbreFiscalDigital (1.0 for 3.2, 1.1 otherwise) signed with this folder's TEST-ONLY "SAT" key
// (sat_test.pfx, password "test"; its certificate is sat_test.cer), remembers every stamp (stamps.tsv
// beside the exe), recovers stamps, cancels them (SAT acuse, EstatusUUID 201/202/203/205), keeps the
// receiver's accept/reject step and answers status (Vigente / Cancelado / No Encontrado).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Xsl;

namespace ServicesStandIn
{
    class Stamp
    {
        public string Uuid, Version, Emisor, Receptor, Total, Tipo, Sello, TrackId, Fecha;
        public string Estado = "Vigente", EstatusCanc = "", Tfd = "", Xml = "", Relacionados = "", Acuse = "";
        public string Cadena => Version == "1.0" ? $"||1.0|{Uuid}|{Fecha}|{Sello}|{Pac.NoCertificadoSAT}||"
                                                 : $"||1.1|{Uuid}|{Fecha}|{Pac.RfcProvCertif}|{Sello}|{Pac.NoCertificadoSAT}||";
        // SAT's rule: nómina, egreso, traslado, pago and totals under 1000 cancel without the receiver's acceptance.
        public bool SinAceptacion
        {
            get
            {
                decimal t;
                return Tipo.Length > 0 && "NETP".IndexOf(char.ToUpperInvariant(Tipo[0])) >= 0
                    || !decimal.TryParse(Total, NumberStyles.Number, CultureInfo.InvariantCulture, out t) || t < 1000m;
            }
        }
        public string EsCancelable => SinAceptacion ? "Cancelable sin aceptación" : "Cancelable con aceptación";
    }

    static class Pac
    {
        /// <summary>
        /// Every stamp carries this one fixed RfcProvCertif, whereas a real PAC writes its own RFC
        /// into the TimbreFiscalDigital.
        /// </summary>
        public const string RfcProvCertif = "AAA010101AAA";
        public const string NsCancela = "http://cancelacfd.sat.gob.mx";
        public static string NoCertificadoSAT, CertificadoSAT;
        static RSA key;
        static X509Certificate2 satCert;
        static string store, baseDir;
        static readonly Dictionary<string, Stamp> byUuid = new Dictionary<string, Stamp>(StringComparer.OrdinalIgnoreCase);
        static readonly Dictionary<string, Stamp> bySello = new Dictionary<string, Stamp>();
        static readonly object gate = new object();

        public static void Init(string dir)
        {
            baseDir = dir;
            satCert = new X509Certificate2(Path.Combine(dir, "sat_test.pfx"), "test", X509KeyStorageFlags.Exportable);
            key = satCert.GetRSAPrivateKey();
            CertificadoSAT = Convert.ToBase64String(satCert.RawData);
            // SAT certificate numbers are the ASCII digits hidden in the serial number's hex.
            string hex = satCert.SerialNumber;
            var sb = new StringBuilder();
            for (int i = 0; i + 1 < hex.Length; i += 2) sb.Append((char)Convert.ToByte(hex.Substring(i, 2), 16));
            NoCertificadoSAT = sb.ToString();
            store = Path.Combine(dir, "stamps.tsv");
            if (File.Exists(store))
                foreach (var line in File.ReadAllLines(store))
                {
                    var f = line.Split('\t');
                    if (f.Length < 16) continue;
                    var s = new Stamp { Uuid = f[0], Version = f[1], Emisor = f[2], Receptor = f[3], Total = f[4], Tipo = f[5], Sello = f[6], TrackId = f[7], Fecha = f[8], Estado = f[9], EstatusCanc = f[10], Tfd = B64d(f[11]), Xml = B64d(f[12]), Relacionados = f[13], Acuse = B64d(f[14]) };
                    byUuid[s.Uuid] = s; bySello[s.Sello] = s;
                }
        }

        static string B64(string s) => Convert.ToBase64String(Encoding.UTF8.GetBytes(s ?? ""));
        static string B64d(string s) => Encoding.UTF8.GetString(Convert.FromBase64String(s));

        static void Save()
        {
            File.WriteAllLines(store, byUuid.Values.Select(s => string.Join("\t", s.Uuid, s.Version, s.Emisor, s.Receptor, s.Total, s.Tipo, s.Sello, s.TrackId, s.Fecha,
                s.Estado, s.EstatusCanc, B64(s.Tfd), B64(s.Xml), s.Relacionados, B64(s.Acuse), "")));
        }

        public static Stamp Find(string uuid)
        {
            lock (gate) { Stamp s; return uuid != null && byUuid.TryGetValue(uuid.Trim(), out s) ? s : null; }
        }

        public static IEnumerable<Stamp> All() { lock (gate) return byUuid.Values.ToList(); }

        static string A(XmlElement e, string name) => e == null ? null : (e.HasAttribute(name) ? e.GetAttribute(name) : e.HasAttribute(name.ToLowerInvariant()) ? e.GetAttribute(name.ToLowerInvariant()) : null);
        static string A3(XmlElement e, string name) => A(e, name) ?? (e != null && e.HasAttribute(char.ToLowerInvariant(name[0]) + name.Substring(1)) ? e.GetAttribute(char.ToLowerInvariant(name[0]) + name.Substring(1)) : null);
        static XmlElement Child(XmlElement e, string local) => e?.ChildNodes.OfType<XmlElement>().FirstOrDefault(c => c.LocalName == local);

        public static XmlDocument Load(string xml)
        {
            var d = new XmlDocument { PreserveWhitespace = true, XmlResolver = null };
            d.LoadXml(xml.Trim().TrimStart('\uFEFF'));
            return d;
        }

        static string Now() => DateTime.UtcNow.AddHours(-6).ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture);

        /// <summary>Stamps a sealed CFDI. Returns the stamp (the stamped document is in Xml), or null with
        /// err = "code - text" using SAT's validation codes. The same sealed CFDI sent again gets its first stamp.</summary>
        public static Stamp Timbrar(string xml, out string err)
        {
            err = null;
            XmlDocument d;
            try { d = Load(xml); }
            catch (XmlException ex) { err = "301 - XML mal formado. " + ex.Message; return null; }
            var r = d.DocumentElement;
            string ver = A(r, "Version");
            if (r.LocalName != "Comprobante" || !r.NamespaceURI.StartsWith("http://www.sat.gob.mx/cfd/") || (ver != "3.2" && ver != "3.3" && ver != "4.0"))
            { err = "301 - XML mal formado. El documento no es un CFDI 3.2, 3.3 o 4.0."; return null; }
            if (d.GetElementsByTagName("TimbreFiscalDigital", "http://www.sat.gob.mx/TimbreFiscalDigital").Count > 0)
            { err = "307 - El CFDI contiene un timbre previo."; return null; }
            string sello = A3(r, "Sello"), cer = A3(r, "Certificado"), noCer = A3(r, "NoCertificado");
            if (string.IsNullOrWhiteSpace(sello) || string.IsNullOrWhiteSpace(cer) || string.IsNullOrWhiteSpace(noCer))
            { err = "302 - Sello mal formado o inválido. Faltan Sello, Certificado o NoCertificado."; return null; }
            X509Certificate2 c; byte[] sig;
            try { c = new X509Certificate2(Convert.FromBase64String(cer)); }
            catch (Exception) { err = "308 - Certificado no expedido por el SAT: el Certificado no es un certificado X.509."; return null; }
            try { sig = Convert.FromBase64String(sello); }
            catch (FormatException) { err = "302 - Sello mal formado o inválido. El Sello no está en Base64."; return null; }
            var pub = c.GetRSAPublicKey();
            if (pub == null || sig.Length * 8 != pub.KeySize) { err = "302 - Sello mal formado o inválido. Su longitud no corresponde a la llave del certificado."; return null; }
            string cadena = CadenaOriginal(d, ver);
            if (cadena == null) { err = "302 - Sello mal formado o inválido. No hay cadena original para la versión " + ver + "."; return null; }
            if (!VerifySeal(pub, cadena, sig, ver)) { err = "302 - Sello mal formado o inválido. No corresponde a la cadena original del comprobante."; return null; }

            lock (gate)
            {
                Stamp prev;
                if (bySello.TryGetValue(sello, out prev)) return prev;
                var em = Child(r, "Emisor"); var re = Child(r, "Receptor");
                var s = new Stamp
                {
                    Uuid = Guid.NewGuid().ToString().ToUpperInvariant(), Version = ver == "3.2" ? "1.0" : "1.1", Sello = sello, Fecha = Now(),
                    Emisor = A3(em, "Rfc") ?? "", Receptor = A3(re, "Rfc") ?? "", Total = A3(r, "Total") ?? "", Tipo = A3(r, "TipoDeComprobante") ?? "",
                    TrackId = Guid.NewGuid().ToString("N"),
                    Relacionados = string.Join(",", d.GetElementsByTagName("*").OfType<XmlElement>().Where(e => e.LocalName == "CfdiRelacionado").Select(e => A(e, "UUID")))
                };
                // SelloSAT is signed with the key Init loads from the local pfx file, and
                // NoCertificadoSAT comes from that certificate. These stamps therefore verify only
                // against that certificate and not against a certificate SAT publishes, while
                // Validar accepts exactly these.
                byte[] sat = key.SignData(Encoding.UTF8.GetBytes(s.Cadena), s.Version == "1.0" ? HashAlgorithmName.SHA1 : HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
                const string ns = "http://www.sat.gob.mx/TimbreFiscalDigital";
                s.Tfd = s.Version == "1.0"
                    ? $"<tfd:TimbreFiscalDigital xmlns:tfd=\"{ns}\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xsi:schemaLocation=\"{ns} http://www.sat.gob.mx/sitio_internet/cfd/TimbreFiscalDigital/TimbreFiscalDigital.xsd\" version=\"1.0\" UUID=\"{s.Uuid}\" FechaTimbrado=\"{s.Fecha}\" selloCFD=\"{sello}\" noCertificadoSAT=\"{NoCertificadoSAT}\" selloSAT=\"{Convert.ToBase64String(sat)}\"/>"
                    : $"<tfd:TimbreFiscalDigital xmlns:tfd=\"{ns}\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xsi:schemaLocation=\"{ns} http://www.sat.gob.mx/sitio_internet/cfd/TimbreFiscalDigital/TimbreFiscalDigitalv11.xsd\" Version=\"1.1\" UUID=\"{s.Uuid}\" FechaTimbrado=\"{s.Fecha}\" RfcProvCertif=\"{RfcProvCertif}\" SelloCFD=\"{sello}\" NoCertificadoSAT=\"{NoCertificadoSAT}\" SelloSAT=\"{Convert.ToBase64String(sat)}\"/>";
                s.Xml = Insert(xml.Trim().TrimStart('\uFEFF'), r.Prefix, s.Tfd);
                byUuid[s.Uuid] = s; bySello[sello] = s;
                Save();
                return s;
            }
        }

        // Puts the TFD into the document's own text (so nothing the issuer sealed changes): inside an
        // existing Complemento, or in a new one placed before any Addenda.
        static string Insert(string xml, string prefix, string tfd)
        {
            string p = prefix.Length > 0 ? prefix + ":" : "";
            var empty = new Regex("<" + Regex.Escape(p) + "Complemento\\s*/>");
            if (empty.IsMatch(xml)) return empty.Replace(xml, "<" + p + "Complemento>" + tfd + "</" + p + "Complemento>", 1);
            int i = xml.LastIndexOf("</" + p + "Complemento>", StringComparison.Ordinal);
            if (i >= 0) return xml.Insert(i, tfd);
            i = xml.IndexOf("<" + p + "Addenda", StringComparison.Ordinal);
            if (i < 0) i = xml.LastIndexOf("</" + p + "Comprobante>", StringComparison.Ordinal);
            return xml.Insert(i, "<" + p + "Complemento>" + tfd + "</" + p + "Complemento>");
        }

        static bool VerifySeal(RSA pub, string cadena, byte[] sig, string ver)
        {
            byte[] data = Encoding.UTF8.GetBytes(cadena);
            return pub.VerifyData(data, sig, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
                || ver == "3.2" && pub.VerifyData(data, sig, HashAlgorithmName.SHA1, RSASignaturePadding.Pkcs1);
        }

        static readonly Dictionary<string, XslCompiledTransform> xslt = new Dictionary<string, XslCompiledTransform>();

        /// <summary>The issuer's cadena original through SAT's stylesheet, or null when the project's stylesheet
        /// is not found or does not load (XSLT\ beside the exe, stubs/Services/XSLT, or the SDK's Resources folder).</summary>
        public static string CadenaOriginal(XmlDocument d, string ver)
        {
            string file = ver == "3.2" ? "CadOri_3_2.xslt" : ver == "3.3" ? "cadenaoriginal_3_3.xslt" : "cadenaoriginal_4_0.xslt";
            XslCompiledTransform t;
            lock (xslt)
                if (!xslt.TryGetValue(file, out t))
                {
                    string path = new[] { Path.Combine(baseDir, "XSLT"), Path.Combine(baseDir, "..", "..", "XSLT"), Path.Combine(baseDir, "..", "..", "..", "..", "008_DramereleFact", "src", "Resources") }
                        .Select(dir => Path.Combine(dir, file)).FirstOrDefault(File.Exists);
                    if (path == null) return null;
                    try { t = new XslCompiledTransform(); t.Load(path, XsltSettings.Default, new XmlUrlResolver()); }
                    catch (Exception ex) { Console.WriteLine("cadena stylesheet " + path + " not usable: " + ex.Message); return null; }
                    xslt[file] = t;
                }
            // The issuer sealed the document before any stamp: the cadena leaves the TFD out.
            var copy = (XmlDocument)d.CloneNode(true);
            foreach (var tfd in copy.GetElementsByTagName("TimbreFiscalDigital", "http://www.sat.gob.mx/TimbreFiscalDigital").OfType<XmlElement>().ToList()) tfd.ParentNode.RemoveChild(tfd);
            var w = new StringWriter();
            t.Transform(copy, null, w);
            return w.ToString();
        }

        /// <summary>What the validator reports for a CFDI: structure, certificate, issuer's seal and, when stamped, the SAT seal.</summary>
        public static string Validar(string xml)
        {
            XmlDocument d;
            try { d = Load(xml); } catch (XmlException ex) { return "Error 301: XML mal formado. " + ex.Message; }
            var r = d.DocumentElement; string ver = A(r, "Version");
            if (r.LocalName != "Comprobante" || (ver != "3.2" && ver != "3.3" && ver != "4.0")) return "Error 301: El documento no es un CFDI 3.2, 3.3 o 4.0.";
            X509Certificate2 c; byte[] sig;
            try { c = new X509Certificate2(Convert.FromBase64String(A3(r, "Certificado"))); sig = Convert.FromBase64String(A3(r, "Sello")); }
            catch (Exception) { return "Error 302: Sello o Certificado ausente o mal formado."; }
            string cadena = CadenaOriginal(d, ver);
            if (cadena == null) return "Error: no se encontró la hoja de estilo de la cadena original para la versión " + ver + ".";
            if (!VerifySeal(c.GetRSAPublicKey(), cadena, sig, ver)) return "Error 302: El sello del emisor no corresponde a la cadena original.";
            var tfd = d.GetElementsByTagName("TimbreFiscalDigital", "http://www.sat.gob.mx/TimbreFiscalDigital").OfType<XmlElement>().FirstOrDefault();
            if (tfd == null) return "Comprobante válido. Versión " + ver + "; sello del emisor verificado; sin timbre fiscal.";
            string v = A(tfd, "Version"), uuid = tfd.GetAttribute("UUID");
            string co = v == "1.0" ? $"||1.0|{uuid}|{tfd.GetAttribute("FechaTimbrado")}|{A3(tfd, "SelloCFD")}|{A3(tfd, "NoCertificadoSAT")}||"
                                   : $"||1.1|{uuid}|{tfd.GetAttribute("FechaTimbrado")}|{tfd.GetAttribute("RfcProvCertif")}|{tfd.GetAttribute("SelloCFD")}|{tfd.GetAttribute("NoCertificadoSAT")}||";
            bool ok = A3(tfd, "NoCertificadoSAT") == NoCertificadoSAT && A3(tfd, "SelloCFD") == A3(r, "Sello")
                && satCert.GetRSAPublicKey().VerifyData(Encoding.UTF8.GetBytes(co), Convert.FromBase64String(A3(tfd, "SelloSAT")), v == "1.0" ? HashAlgorithmName.SHA1 : HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
            return ok ? "Comprobante válido. Versión " + ver + "; sello del emisor y timbre fiscal verificados. UUID " + uuid + "."
                      : "Error 302: El timbre fiscal " + uuid + " no corresponde al comprobante o a un certificado del SAT.";
        }

        /// <summary>The stamp a CFDI already got: by the UUID of its TFD, else by its seal.</summary>
        public static Stamp Recuperar(string xml)
        {
            try
            {
                var d = Load(xml);
                var tfd = d.GetElementsByTagName("TimbreFiscalDigital", "http://www.sat.gob.mx/TimbreFiscalDigital").OfType<XmlElement>().FirstOrDefault();
                if (tfd != null) return Find(tfd.GetAttribute("UUID"));
                string sello = A3(d.DocumentElement, "Sello");
                lock (gate) { Stamp s; return sello != null && bySello.TryGetValue(sello, out s) ? s : null; }
            }
            catch (XmlException) { return null; }
        }

        /// <summary>Cancels one UUID and returns SAT's EstatusUUID: 201 accepted (cancelled, or waiting for the
        /// receiver when it needs acceptance), 202 already cancelled or in process, 203 not the issuer's, 205 unknown.</summary>
        public static string Cancelar(string uuid, string rfcEmisor)
        {
            lock (gate)
            {
                Stamp s;
                if (uuid == null || !byUuid.TryGetValue(uuid.Trim(), out s)) return "205";
                if (!string.IsNullOrEmpty(rfcEmisor) && !string.Equals(rfcEmisor.Trim(), s.Emisor, StringComparison.OrdinalIgnoreCase)) return "203";
                if (s.Estado == "Cancelado" || s.EstatusCanc == "En proceso") return "202";
                if (s.SinAceptacion) { s.Estado = "Cancelado"; s.EstatusCanc = "Cancelado sin aceptación"; }
                else s.EstatusCanc = "En proceso";
                Save();
                return "201";
            }
        }

        /// <summary>The receiver's answer to a pending cancellation; returns SAT's code (1000 taken, 1001 nothing
        /// pending, 1002 answered before, 1003 not the receiver, 1005 unknown UUID).</summary>
        public static string Responder(string uuid, string rfcReceptor, bool acepta)
        {
            lock (gate)
            {
                Stamp s;
                if (uuid == null || !byUuid.TryGetValue(uuid.Trim(), out s)) return "1005";
                if (!string.IsNullOrEmpty(rfcReceptor) && !string.Equals(rfcReceptor.Trim(), s.Receptor, StringComparison.OrdinalIgnoreCase)) return "1003";
                if (s.EstatusCanc == "Cancelado con aceptación" || s.EstatusCanc == "Solicitud rechazada") return "1002";
                if (s.EstatusCanc != "En proceso") return "1001";
                if (acepta) { s.Estado = "Cancelado"; s.EstatusCanc = "Cancelado con aceptación"; } else s.EstatusCanc = "Solicitud rechazada";
                Save();
                return "1000";
            }
        }

        /// <summary>Whether an encrypted PKCS#8 key (DER, Base64) opens with its password and is the certificate's key.</summary>
        public static bool EsLlaveDe(X509Certificate2 cer, string llave, string contrasena)
        {
            try
            {
                var k = (Org.BouncyCastle.Crypto.Parameters.RsaKeyParameters)Org.BouncyCastle.Security.PrivateKeyFactory.DecryptKey((contrasena ?? "").ToCharArray(), Convert.FromBase64String(llave ?? ""));
                return new Org.BouncyCastle.Math.BigInteger(1, cer.GetRSAPublicKey().ExportParameters(false).Modulus).Equals(k.Modulus);
            }
            catch (Exception) { return false; }
        }

        public static void SetAcuse(string uuid, string acuse) { lock (gate) { var s = Find(uuid); if (s != null) { s.Acuse = acuse; Save(); } } }

        /// <summary>UUIDs a SAT cancellation request names (Folio/@UUID of 2022, or UUID elements), its issuer
        /// RFC, and whether it carries an XML signature that holds.</summary>
        public static List<string> LeerSolicitud(XmlDocument d, out string rfc, out bool firmaOk)
        {
            rfc = d.DocumentElement.GetAttribute("RfcEmisor");
            if (rfc.Length == 0) rfc = d.DocumentElement.GetAttribute("RfcReceptor");
            var list = new List<string>();
            foreach (XmlElement e in d.GetElementsByTagName("*"))
            {
                if (e.LocalName == "Folio" && e.HasAttribute("UUID")) list.Add(e.GetAttribute("UUID"));
                if (e.LocalName == "UUID" && e.NamespaceURI != "http://www.w3.org/2000/09/xmldsig#") list.Add(e.InnerText.Trim());
            }
            firmaOk = false;
            var sig = d.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl).OfType<XmlElement>().FirstOrDefault();
            if (sig != null)
            {
                try { var sx = new SignedXml(d); sx.LoadXml(sig); firmaOk = sx.CheckSignature(); }
                catch (CryptographicException) { }
            }
            return list;
        }

        /// <summary>SAT's cancellation acuse for the given folios and codes, signed with the stand-in's SAT key.
        /// A request-level error (301/302) gives CodEstatus and no folios.</summary>
        public static string Acuse(string rfcEmisor, IList<KeyValuePair<string, string>> folios, string codEstatus = null)
        {
            var d = new XmlDocument();
            var root = d.CreateElement("Acuse", NsCancela);
            d.AppendChild(root);
            root.SetAttribute("Fecha", Now());
            root.SetAttribute("RfcEmisor", rfcEmisor ?? "");
            if (codEstatus != null) root.SetAttribute("CodEstatus", codEstatus);
            foreach (var f in folios)
            {
                var fo = d.CreateElement("Folios", NsCancela);
                fo.AppendChild(d.CreateElement("UUID", NsCancela)).InnerText = f.Key;
                fo.AppendChild(d.CreateElement("EstatusUUID", NsCancela)).InnerText = f.Value;
                root.AppendChild(fo);
            }
            // The acuse is signed with that same local key and carries its certificate in KeyInfo,
            // unlike SAT's acuse, which is signed with SAT's own certificate.
            var sx = new SignedXml(d) { SigningKey = key };
            var rf = new Reference("");
            rf.AddTransform(new XmlDsigEnvelopedSignatureTransform());
            sx.AddReference(rf);
            var ki = new KeyInfo(); ki.AddClause(new KeyInfoX509Data(satCert)); sx.KeyInfo = ki;
            sx.ComputeSignature();
            root.AppendChild(d.ImportNode(sx.GetXml(), true));
            return d.OuterXml;
        }

        /// <summary>Cancels each UUID and returns the signed acuse (and the per-UUID codes).</summary>
        public static string CancelarVarios(IEnumerable<string> uuids, string rfcEmisor, out List<KeyValuePair<string, string>> codes)
        {
            codes = uuids.Distinct(StringComparer.OrdinalIgnoreCase).Select(u => new KeyValuePair<string, string>(u.ToUpperInvariant(), Cancelar(u, rfcEmisor))).ToList();
            string acuse = Acuse(rfcEmisor, codes);
            foreach (var c in codes) if (c.Value == "201") SetAcuse(c.Key, acuse);
            return acuse;
        }

        /// <summary>SAT's status answer: CodigoEstatus, Estado, EsCancelable, EstatusCancelacion.</summary>
        public static string[] Estatus(string uuid, string re, string rr, string tt)
        {
            var s = Find(uuid);
            decimal a, b;
            bool totalOk = tt == null || (decimal.TryParse(tt, NumberStyles.Number, CultureInfo.InvariantCulture, out a) && decimal.TryParse(s?.Total, NumberStyles.Number, CultureInfo.InvariantCulture, out b) && a == b);
            if (s == null || (re != null && !re.Equals(s.Emisor, StringComparison.OrdinalIgnoreCase)) || (rr != null && !rr.Equals(s.Receptor, StringComparison.OrdinalIgnoreCase)) || !totalOk)
                return new[] { "N - 602: Comprobante no encontrado.", "No Encontrado", "", "" };
            return new[] { "S - Comprobante obtenido satisfactoriamente.", s.Estado, s.Estado == "Cancelado" ? "No cancelable" : s.EsCancelable, s.EstatusCanc };
        }
    }
}

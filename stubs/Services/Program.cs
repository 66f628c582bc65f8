// Stands in for the outside web services the project's clients call: the PACs (PAX, Detecno, Comercio
// Digital, Facture Hoy, Diverza, InvoiceOne, Solución Factible, BanBajío, ATEB), SAT's ConsultaCFDIService,
// the ATEB validator, the SDK's licence/statistics service (its licence answer is always a refusal) and
// Google's Places text search and Geocoding (from gazetteer.tsv). One HttpListener on 127.0.0.1:8085;
// each client keeps its own path and only swaps scheme, host and port for http://127.0.0.1:8085.
// SOAP requests go by their operation element (Soap.cs); the REST and Google calls by path (below).
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Web;
using System.Web.Script.Serialization;

namespace ServicesStandIn
{
    class Req
    {
        public string Method, Path, Body, RawUrl;
        public NameValueCollection Query, Headers;
    }

    class Resp
    {
        public int Status = 200;
        public string ContentType = "text/xml; charset=utf-8", Body = "";
        public Dictionary<string, string> Headers = new Dictionary<string, string>();
        public Resp(int status, string type, string body) { Status = status; ContentType = type; Body = body; }
    }

    static class Program
    {
        static void Main(string[] args)
        {
            string prefix = args.Length > 0 ? args[0] : "http://127.0.0.1:8085/";
            Pac.Init(AppDomain.CurrentDomain.BaseDirectory);
            Google.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gazetteer.tsv"));
            var listener = new HttpListener();
            listener.Prefixes.Add(prefix);
            if (prefix.Contains("://127.0.0.1:")) listener.Prefixes.Add(prefix.Replace("://127.0.0.1:", "://localhost:"));
            listener.Start();
            Console.WriteLine("Services stand-in listening on " + prefix + " (SAT test certificate " + Pac.NoCertificadoSAT + ")");
            while (true)
            {
                var ctx = listener.GetContext();
                ThreadPool.QueueUserWorkItem(_ => Serve(ctx));
            }
        }

        static void Serve(HttpListenerContext ctx)
        {
            Resp resp;
            try
            {
                var q = ctx.Request.RawUrl.IndexOf('?');
                var req = new Req
                {
                    Method = ctx.Request.HttpMethod, RawUrl = ctx.Request.RawUrl,
                    Path = (q < 0 ? ctx.Request.RawUrl : ctx.Request.RawUrl.Substring(0, q)).ToLowerInvariant(),
                    Query = HttpUtility.ParseQueryString(q < 0 ? "" : ctx.Request.RawUrl.Substring(q + 1), Encoding.UTF8),
                    Headers = ctx.Request.Headers,
                    Body = new StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd()
                };
                resp = Route(req);
            }
            catch (Exception ex) { resp = new Resp(500, "text/plain; charset=utf-8", "Error interno del servicio: " + ex); }
            Console.WriteLine(DateTime.Now.ToString("HH:mm:ss") + " " + ctx.Request.HttpMethod + " " + ctx.Request.RawUrl + " -> " + resp.Status);
            try
            {
                var bytes = Encoding.UTF8.GetBytes(resp.Body);
                ctx.Response.StatusCode = resp.Status;
                ctx.Response.ContentType = resp.ContentType;
                foreach (var h in resp.Headers) ctx.Response.Headers[h.Key] = h.Value;
                ctx.Response.ContentLength64 = bytes.Length;
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                ctx.Response.Close();
            }
            catch (Exception ex) { Console.WriteLine("write failed: " + ex.Message); }
        }

        static Resp Text(int status, string body) => new Resp(status, "text/plain; charset=utf-8", body);

        static Resp Route(Req r)
        {
            string p = r.Path;
            if (p.Contains("/maps/api/place/textsearch/")) return Google.Places(r);
            if (p.Contains("/maps/api/geocode/")) return Google.Geocode(r);
            if (r.Method != "POST") return Text(200, "Services stand-in. POST a SOAP request or use a REST path.");
            if (r.Body.Contains("Envelope") && r.Body.Contains("Body")) return Soap.Handle(r);
            if (p.EndsWith("/timbre/timbrar.aspx")) return ComercioDigital(r, r.Query["rfc"], r.Query["pwd"], fragment: true);
            if (p.EndsWith("/timbrarv5.aspx") || p.EndsWith("/timbrarv5")) return ComercioDigital(r, r.Headers["usrws"], r.Headers["pwdws"], fragment: false);
            if (p.EndsWith("/documents/stamp")) return DiverzaJson(r);
            if (p.EndsWith("/stamp/complete")) return PlainStamp(r.Body, r.Headers["x-auth-token"], "x-auth-token");
            if (p.EndsWith("/stamp/cancel")) return DiverzaCancel(r);
            if (p.EndsWith("/banbajio/timbrar")) return PlainStamp(r.Body, r.Headers["usuario"] != null && r.Headers["password"] != null ? r.Headers["usuario"] : null, "usuario/password");
            return Text(404, "Ruta no atendida por el stand-in: " + r.Path);
        }

        // Comercio Digital (ComercioDigital.vb). 3.2: POST /timbre/timbrar.aspx?rfc=&pwd=[&tipo=PRUEBA], body CFDI,
        // answers the bare TFD. 3.3: POST /timbre/timbrarV5.aspx, 4.0: POST /timbre4/timbrarV5, headers usrws/pwdws,
        // answer the whole stamped CFDI. Every answer is 200 with headers saldo, cadena (TFD cadena), codigo and
        // errMsg; a rejection has the body "Error <code> - <text>".
        static Resp ComercioDigital(Req r, string user, string pwd, bool fragment)
        {
            string err = null; Stamp s = null;
            // Any non-empty user and password are accepted without being checked against an
            // account, unlike the stamping service imitated, which rejects credentials it does not
            // know.
            if (string.IsNullOrEmpty(user) || string.IsNullOrEmpty(pwd)) err = "Error 101 - Usuario o contraseña inválidos.";
            else { s = Pac.Timbrar(r.Body, out err); if (err != null) err = "Error " + err; }
            var resp = Text(200, err ?? (fragment ? s.Tfd : s.Xml));
            if (err == null) resp.ContentType = "text/xml; charset=utf-8";
            resp.Headers["saldo"] = "1000";
            resp.Headers["codigo"] = err == null ? "0" : err.Substring(6, 3);
            resp.Headers["errMsg"] = err == null ? "" : Uri.EscapeDataString(err);
            resp.Headers["cadena"] = err == null ? s.Cadena : "";
            return resp;
        }

        // Diverza/conectorfiscal (Diversa.vb, Diversa2.Timbrar) and BanBajío: POST the CFDI as the body with the
        // credential header(s); 200 with the stamped CFDI, or 400/401 with the error text.
        static Resp PlainStamp(string body, string credential, string what)
        {
            // Any non-blank credential header is accepted as it stands; the service imitated
            // authenticates it against an account instead.
            if (string.IsNullOrWhiteSpace(credential)) return Text(401, "401 - Falta la credencial " + what + ".");
            string err; var s = Pac.Timbrar(body, out err);
            return err == null ? new Resp(200, "text/xml; charset=utf-8", s.Xml) : Text(400, err);
        }

        // Diverza cancellation (Diversa.Cancelar, Diversa2.Cancelar): POST /stamp/cancel with x-auth-token; the body is
        // the stamped CFDI (its TFD UUID and Emisor are cancelled) or a SAT Cancelacion request. 200 with the signed
        // acuse when a folio was accepted (201) or was already cancelled (202); 400 with the codes otherwise.
        static Resp DiverzaCancel(Req r)
        {
            // Any non-blank x-auth-token is accepted without being looked up, unlike the imitated
            // cancellation service, which authenticates the token.
            if (string.IsNullOrWhiteSpace(r.Headers["x-auth-token"])) return Text(401, "401 - Falta x-auth-token.");
            System.Xml.XmlDocument d;
            try { d = Pac.Load(r.Body); } catch (System.Xml.XmlException ex) { return Text(400, "301 - XML mal formado. " + ex.Message); }
            string rfc; bool firma; List<string> uuids;
            var tfd = d.GetElementsByTagName("TimbreFiscalDigital", "http://www.sat.gob.mx/TimbreFiscalDigital");
            if (tfd.Count > 0)
            {
                uuids = new List<string> { ((System.Xml.XmlElement)tfd[0]).GetAttribute("UUID") };
                var em = d.DocumentElement.ChildNodes.OfType<System.Xml.XmlElement>().FirstOrDefault(e => e.LocalName == "Emisor");
                rfc = em == null ? null : em.HasAttribute("Rfc") ? em.GetAttribute("Rfc") : em.GetAttribute("rfc");
                firma = true;
            }
            else uuids = Pac.LeerSolicitud(d, out rfc, out firma);
            if (!firma) return Text(400, "302 - Sello mal formado o inválido.");
            if (uuids.Count == 0) return Text(400, "301 - XML mal formado. No hay UUID que cancelar.");
            List<KeyValuePair<string, string>> codes;
            string acuse = Pac.CancelarVarios(uuids, rfc, out codes);
            return codes.Any(c => c.Value == "201" || c.Value == "202") ? new Resp(200, "text/xml; charset=utf-8", acuse)
                : Text(400, string.Join("\n", codes.Select(c => c.Key + " " + c.Value + (c.Value == "205" ? " - UUID no existe" : " - UUID no corresponde al emisor"))));
        }

        // Diverza JSON (Diversa2.Timbrar3_3 -> /api/v1/documents/stamp, Timbrar40 -> /api/v2/documents/stamp):
        // {"credentials":{"id","token"},"issuer":{"rfc"},"document":{"certificate-number","content":Base64 CFDI,...}}.
        // 200 answers pretty-printed JSON whose last member, on its own line, is "content": Base64 stamped CFDI.
        // 400 answers {"stage","message","error_details":{"sat_error_message":[...]}} (v1: "stage": "Error").
        static Resp DiverzaJson(Req r)
        {
            string err = null; Stamp s = null;
            try
            {
                var json = new JavaScriptSerializer { MaxJsonLength = int.MaxValue }.Deserialize<Dictionary<string, object>>(r.Body);
                var cred = json.ContainsKey("credentials") ? json["credentials"] as Dictionary<string, object> : null;
                var doc = json.ContainsKey("document") ? json["document"] as Dictionary<string, object> : null;
                var issuer = json.ContainsKey("issuer") ? json["issuer"] as Dictionary<string, object> : null;
                // Any non-empty id and token are accepted. Only the issuer RFC is compared with
                // the document, whereas the imitated service authenticates the credentials
                // themselves.
                if (cred == null || string.IsNullOrEmpty(cred["id"] as string) || string.IsNullOrEmpty(cred["token"] as string)) err = "401 - Credenciales inválidas.";
                else if (doc == null || !doc.ContainsKey("content")) err = "301 - Falta document.content.";
                else
                {
                    string xml = Encoding.UTF8.GetString(Convert.FromBase64String((string)doc["content"]));
                    var emisor = System.Text.RegularExpressions.Regex.Match(xml, "<(\\w+:)?Emisor\\s[^>]*?\\b[Rr]fc=\"([^\"]*)\"");
                    if (issuer != null && emisor.Success && !string.Equals(issuer["rfc"] as string, emisor.Groups[2].Value, StringComparison.OrdinalIgnoreCase))
                        err = "303 - El RFC del emisor no corresponde al documento.";
                    else s = Pac.Timbrar(xml, out err);
                }
            }
            catch (Exception ex) when (ex is ArgumentException || ex is FormatException || ex is InvalidOperationException || ex is KeyNotFoundException) { err = "301 - Petición mal formada. " + ex.Message; }
            var js = new JavaScriptSerializer();
            if (err != null)
                return new Resp(400, "application/json; charset=utf-8", "{\n  \"stage\": " + js.Serialize(r.Path.Contains("/v1/") ? "Error" : "validation") +
                    ",\n  \"message\": " + js.Serialize(err) + ",\n  \"error_details\": {\n    \"sat_error_message\": [" + js.Serialize(err) + "]\n  }\n}");
            return new Resp(200, "application/json; charset=utf-8", "{\n  \"uuid\": \"" + s.Uuid + "\",\n  \"ref_id\": \"" + s.TrackId +
                "\",\n  \"content\": \"" + Convert.ToBase64String(Encoding.UTF8.GetBytes(s.Xml)) + "\"\n}");
        }
    }

    // Google Maps (frmMain.vb): GET /maps/api/place/textsearch/{xml|json}?query=<name>, <town>, Mexico&key=... and
    // GET /maps/api/geocode/{xml|json}?address=<street>, <colonia>, <town>, Mexico. Places finds a "place" row of
    // gazetteer.tsv by name (and town when given); Geocoding finds the most specific "sublocality" (colonia in
    // its town) or "locality" row among the address parts. No match: status ZERO_RESULTS.
    static class Google
    {
        class Row { public string Kind, Name, Town, State, PlaceId; public double Lat, Lng; }
        static List<Row> rows = new List<Row>();

        public static void Load(string file)
        {
            foreach (var line in File.ReadAllLines(file, Encoding.UTF8))
            {
                if (line.StartsWith("#") || line.Trim().Length == 0) continue;
                var f = line.Split('\t');
                rows.Add(new Row { Kind = f[0], Name = f[1], Town = f[2], State = f[3], Lat = double.Parse(f[4], CultureInfo.InvariantCulture), Lng = double.Parse(f[5], CultureInfo.InvariantCulture), PlaceId = f[6] });
            }
        }

        static string Norm(string s)
        {
            var sb = new StringBuilder();
            foreach (var ch in (s ?? "").Normalize(NormalizationForm.FormD))
                if (CharUnicodeInfo.GetUnicodeCategory(ch) != UnicodeCategory.NonSpacingMark) sb.Append(char.ToLowerInvariant(ch));
            return string.Join(" ", sb.ToString().Split(new[] { ' ', '.' }, StringSplitOptions.RemoveEmptyEntries));
        }

        static string[] Parts(string q) => (q ?? "").Split(',').Select(Norm).Where(x => x.Length > 0 && x != "mexico").ToArray();

        public static Resp Places(Req r)
        {
            // The key query parameter is never read, so a missing or invalid key still gets
            // results; Google's Places API answers REQUEST_DENIED in that case.
            var parts = Parts(r.Query["query"]);
            // Results come only from gazetteer.tsv rows of kind place, matched by normalised name
            // and optionally by town, rather than from Google's place data.
            var hits = parts.Length == 0 ? new List<Row>() : rows.Where(x => x.Kind == "place" && (Norm(x.Name) == parts[0] || parts[0].Length >= 4 && Norm(x.Name).Contains(parts[0]))
                && (parts.Length == 1 || parts.Skip(1).Any(p => p == Norm(x.Town)))).ToList();
            return Answer(r, "PlaceSearchResponse", hits);
        }

        public static Resp Geocode(Req r)
        {
            var parts = Parts(r.Query["address"]);
            // Only gazetteer.tsv rows whose normalised names equal whole address parts can match,
            // so the street part never changes the answer, whereas Google's Geocoding resolves the
            // full address. The key is ignored here as in Places.
            var hit = rows.FirstOrDefault(x => x.Kind == "sublocality" && parts.Contains(Norm(x.Name)) && parts.Contains(Norm(x.Town)))
                   ?? rows.FirstOrDefault(x => x.Kind == "locality" && parts.Contains(Norm(x.Name)));
            return Answer(r, "GeocodeResponse", hit == null ? new List<Row>() : new List<Row> { hit });
        }

        static string Address(Row x) => x.Kind == "locality" ? x.Name + ", " + x.State + ", México" : x.Name + ", " + x.Town + ", " + x.State + ", México";

        static Resp Answer(Req r, string root, List<Row> hits)
        {
            string status = hits.Count > 0 ? "OK" : "ZERO_RESULTS";
            Func<double, string> num = d => d.ToString("0.0000000", CultureInfo.InvariantCulture);
            // The answer is always XML typed application/xml, even on the /json paths, where
            // Google returns JSON.
            var sb = new StringBuilder("<?xml version=\"1.0\" encoding=\"UTF-8\"?>\n<" + root + ">\n <status>" + status + "</status>\n");
            foreach (var x in hits)
                sb.Append(" <result>\n  <type>" + (x.Kind == "place" ? "establishment" : x.Kind) + "</type>\n" + (x.Kind == "place" ? "  <name>" + HttpUtility.HtmlEncode(x.Name) + "</name>\n" : "") +
                    "  <formatted_address>" + HttpUtility.HtmlEncode(Address(x)) + "</formatted_address>\n  <geometry>\n   <location>\n    <lat>" + num(x.Lat) + "</lat>\n    <lng>" + num(x.Lng) +
                    "</lng>\n   </location>\n  </geometry>\n  <place_id>" + x.PlaceId + "</place_id>\n </result>\n");
            return new Resp(200, "application/xml; charset=UTF-8", sb.Append("</" + root + ">\n").ToString());
        }
    }
}

/*
 * Shared xUnit fixture that brings the site up for the tests and puts the database back
 * afterwards. The constructor points the BDSAC7 ODBC entry at loopback and snapshots the key
 * values of every table with an office, branch, key or session column. It then swaps SACParam for
 * one fixed row, creates the folders, and starts WebHost.exe under Mono until the host reports it
 * is serving. Ejecuta, Lee and Filas each open their own connection and bind values by position as
 * @p0, @p1 and so on. Dispose undoes the setup: host, temporary folder, new key rows, then
 * SACParam.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Text.RegularExpressions;
using System.Threading;
using System.Xml.Linq;
using Microsoft.Win32;
using Xunit;

namespace NorbeRia.Tests
{
    /// <summary>
    /// The site as served: sets the database server the pages read from the registry and starts the
    /// web host on the site's folder. Needs the SQL Server stand-in running with DBSAC7's tables.
    /// Afterwards DBSAC7 holds again only what it held before.
    /// </summary>
    public sealed class Sitio : IDisposable
    {
        public const string Conexion = "Data Source=127.0.0.1;Initial Catalog=DBSAC7;User ID=usuario;Password=PASSWORD;MultipleActiveResultSets=true";
        /// <summary>
        /// Port 8089 must match the port passed to WebHost.exe in the constructor.
        /// </summary>
        public readonly string Url = "http://127.0.0.1:8089/";
        /// <summary>
        /// A per-run temporary folder ending in '/', so callers append names directly; Dispose
        /// deletes it with everything the tests wrote there.
        /// </summary>
        public readonly string Carpeta = Path.Combine(Path.GetTempPath(), "NorbeRiaTests-" + Guid.NewGuid().ToString("N")) + "/";
        public readonly HttpClient Http = new HttpClient { Timeout = TimeSpan.FromSeconds(120) };
        readonly Process host;
        // Each table's key column (office, branch, customer, session) with the keys it held before the tests.
        readonly List<Tuple<string, string, object[]>> llaves = new List<Tuple<string, string, object[]>>();
        /// <summary>
        /// The SACParam rows as read before the tests, written back by Dispose.
        /// </summary>
        readonly List<object[]> parametros = new List<object[]>();
        const string ColumnasParam = "DirectorioFactElectronica, DirectorioFacElectronicaAgeMes, MailServer, MailServerPort, ParamTicket, LlaveMaestra";

        public Sitio()
        {
            string raiz = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(raiz, "EnterpriseApplications.sln"))) raiz = Path.GetDirectoryName(raiz.TrimEnd('/'));
            string sitio = Path.Combine(raiz, "010_NorbeRia", "src");

            // CreateSubKey opens the DSN key or creates it; Flush writes the new server value out
            // before the host starts.
            using (var dsn = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\ODBC\ODBC.INI\BDSAC7"))
            {
                dsn.SetValue("Server", "127.0.0.1");
                dsn.Flush();
            }
            // LOWER makes the column match case-insensitive. Table and column names come from
            // INFORMATION_SCHEMA and are pasted into the SQL, since identifiers cannot be
            // parameters.
            foreach (var columna in Filas("Select TABLE_NAME, COLUMN_NAME From INFORMATION_SCHEMA.COLUMNS Where LOWER(COLUMN_NAME) In ('oficina', 'sucursal', 'clave', 'sesionid')"))
                llaves.Add(Tuple.Create((string)columna[0], (string)columna[1], Filas("Select Distinct " + columna[1] + " From " + columna[0] + " Where " + columna[1] + " Is Not Null").Select(f => f[0]).ToArray()));
            parametros.AddRange(Filas("Select " + ColumnasParam + " From SACParam"));
            Ejecuta("Delete From SACParam");
            // One known row replaces whatever parameters the database had, so the pages run with
            // the same settings every time.
            Ejecuta("Insert Into SACParam (" + ColumnasParam + ") Values ('', 1, '', 0, 0, 0)");

            var ajustes = XDocument.Load(Path.Combine(sitio, "Web.config")).Descendants("add");
            // The DirectorioDefault folder named in Web.config's appSettings must exist before the
            // host starts; TimbradoTests reads the CFDI log from it.
            Directory.CreateDirectory(ajustes.First(a => (string)a.Attribute("key") == "DirectorioDefault").Attribute("value").Value);
            Directory.CreateDirectory(Carpeta);

            var inicio = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WebHost.exe") + "\" \"" + sitio + "\" 8089")
            { UseShellExecute = false, RedirectStandardOutput = true };
            // MONO_IOMAP=all lets Mono resolve paths regardless of letter case or slash direction.
            inicio.EnvironmentVariables["MONO_IOMAP"] = "all";
            var sirviendo = new ManualResetEvent(false);
            host = new Process { StartInfo = inicio };
            // The handler is attached before Start; e.Data is null once the output ends.
            host.OutputDataReceived += (o, e) => { if (e.Data != null && e.Data.StartsWith("Serving")) sirviendo.Set(); };
            host.Start();
            host.BeginOutputReadLine();
            // Waits at most a minute for the Serving line and carries on even if it never comes.
            sirviendo.WaitOne(60000);
        }

        public void Ejecuta(string sql, params object[] valores)
        {
            using (var c = new SqlConnection(Conexion))
            {
                c.Open();
                var cmd = new SqlCommand(sql, c);
                // Each value becomes @p0, @p1, … in order, its SQL type inferred by AddWithValue.
                for (int i = 0; i < valores.Length; i++) cmd.Parameters.AddWithValue("@p" + i, valores[i]);
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Reads every row of an unparameterised query as an array of its column values; only the
        /// constructor uses it.
        /// </summary>
        List<object[]> Filas(string sql)
        {
            var filas = new List<object[]>();
            using (var c = new SqlConnection(Conexion))
            {
                c.Open();
                using (var r = new SqlCommand(sql, c).ExecuteReader())
                    while (r.Read()) { var f = new object[r.FieldCount]; r.GetValues(f); filas.Add(f); }
            }
            return filas;
        }

        public object Lee(string sql, params object[] valores)
        {
            using (var c = new SqlConnection(Conexion))
            {
                c.Open();
                var cmd = new SqlCommand(sql, c);
                for (int i = 0; i < valores.Length; i++) cmd.Parameters.AddWithValue("@p" + i, valores[i]);
                // ExecuteScalar gives the first column of the first row; callers use it for
                // Count(*) and convert with Convert.ToInt32.
                return cmd.ExecuteScalar();
            }
        }

        /// <summary>A new session row; returns its id.</summary>
        public string NuevaSesion()
        {
            // 20 hex characters; the certificate test expects the user CAJERO1 to be recorded in
            // CapturoCambio.
            string sid = Guid.NewGuid().ToString("N").Substring(0, 20);
            Ejecuta("Insert Into SACSesion (SesionId, Usuario) Values (@p0, 'CAJERO1')", sid);
            return sid;
        }

        /// <summary>
        /// Blocks on the result; GetStringAsync throws for a non-success status, so a failing page
        /// surfaces as an exception rather than as HTML.
        /// </summary>
        public string Get(string pagina) { return Http.GetStringAsync(Url + pagina).Result; }

        /// <summary>Posts the page's form back as the browser would, with the given fields and files.</summary>
        public HttpResponseMessage Envia(string pagina, string html, Dictionary<string, string> campos, Dictionary<string, string> archivos = null)
        {
            var forma = new MultipartFormDataContent();
            // Copies back the hidden fields whose names start with __ (view state, event
            // validation and the like), matching only the attribute order type, name, id, value.
            foreach (Match m in Regex.Matches(html, "<input type=\"hidden\" name=\"(__\\w+)\" id=\"\\w+\" value=\"([^\"]*)\""))
                forma.Add(new StringContent(m.Groups[2].Value), m.Groups[1].Value);
            foreach (var c in campos) forma.Add(new StringContent(c.Value), c.Key);
            foreach (var a in archivos ?? new Dictionary<string, string>())
                forma.Add(new ByteArrayContent(File.ReadAllBytes(a.Value)), a.Key, Path.GetFileName(a.Value));
            // The response is returned unchecked; callers read its body or headers.
            return Http.PostAsync(Url + pagina, forma).Result;
        }

        public void Dispose()
        {
            // The host is stopped before the folder and rows it uses are removed.
            if (!host.HasExited) host.Kill();
            Directory.Delete(Carpeta, true);
            foreach (var l in llaves)
                Ejecuta("Delete From " + l.Item1 + " Where " + l.Item2 + " Is Not Null" + (l.Item3.Length == 0 ? "" : " And " + l.Item2 + " Not In (" + string.Join(", ", l.Item3.Select((v, i) => "@p" + i)) + ")"), l.Item3);
            Ejecuta("Delete From SACParam");
            // Each saved row supplies its six values in ColumnasParam order.
            foreach (var p in parametros) Ejecuta("Insert Into SACParam (" + ColumnasParam + ") Values (@p0, @p1, @p2, @p3, @p4, @p5)", p);
        }
    }

    /// <summary>
    /// Binds the collection name used by the test classes to one Sitio, created before the first of
    /// them and disposed after the last; xUnit does not run tests of one collection in parallel.
    /// </summary>
    [CollectionDefinition("Sitio")]
    public class SitioColeccion : ICollectionFixture<Sitio> { }
}

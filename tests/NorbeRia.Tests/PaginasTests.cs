/*
 * Exercises pages of the site end to end through the shared Sitio fixture. Each page must refuse
 * an unknown session. The certificate page must store uploaded CSD files and their validity dates
 * on every series of an RFC. The XML download must find a stamped file by its UUID, and the mail
 * page must send the invoice PDF and XML to a local SMTP sink. Tests seed their own rows under a
 * fresh random key, fetch the page with a new session, then post the form back with Envia so the
 * hidden WebForms fields travel with the input.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using Xunit;

namespace NorbeRia.Tests
{
    [Collection("Sitio")]
    public class PaginasTests
    {
        readonly Sitio s;
        public PaginasTests(Sitio sitio) { s = sitio; }

        static string Clave() { return Guid.NewGuid().ToString("N").Substring(0, 10).ToUpper(); }

        [Theory]
        [InlineData("detalle_certificado.aspx?RFC=AAA010101AAA&SId=")]
        [InlineData("EnviaCorreoConfirm.aspx?VtaC=1-1-1-1-1&SId=")]
        [InlineData("genera_cfdi_factura_global_cancelacion.aspx?Folio=01,F,21&SId=")]
        [InlineData("genera_cfdi.aspx?Folio=1,1-1-1-1-1,0,XAXX010101000,F&SId=")]
        [InlineData("genera_cfdi_confirm.aspx?Folio=1,1-1-1-1-1,0,XAXX010101000,F&Clave=1&Tipo=S&SId=")]
        [InlineData("genera_cfdi_factura_global.aspx?Folio=1,F,7&SId=")]
        [InlineData("genera_cfdi_nota_credito.aspx?Folio=1,1,1,1,9&SId=")]
        public void UnaSesionDesconocidaSeRechaza(string pagina)
        {
            // Fixture sessions are 20 hex characters, so the id desconocida appended to each
            // page's empty SId never matches a session row.
            Assert.Contains("No existe la sesion", s.Get(pagina + "desconocida"));
        }

        [Fact]
        public void SubeElCertificadoYGuardaSusFechasEnCadaSerieDelRfc()
        {
            // An RFC may hold "&"; the page shows it as text.
            string rfc = "T&" + Clave(), dir = s.Carpeta + rfc + "/";
            // Two series, A and B, share one office key (the first ten characters of the RFC) and
            // the same RFC, so a single upload is expected to update both rows.
            Directory.CreateDirectory(dir);
            foreach (string serie in new[] { "A", "B" })
                s.Ejecuta("Insert Into SACOficinaSerie (Oficina, Serie, RFC, Emisor, CFDDirectorio) Values (@p0, @p1, @p2, 'Emisor de prueba', @p3)", rfc.Substring(0, 10), serie, rfc, dir);
            string cer = s.Carpeta + "prueba.cer", key = s.Carpeta + "prueba.key";
            // OpenSSL makes a throwaway self-signed certificate in DER form and an unencrypted
            // key; WaitForExit makes sure both files are written before they are uploaded.
            Process.Start("openssl", "req -x509 -newkey rsa:2048 -nodes -days 30 -subj /CN=Prueba -keyout " + key + " -outform DER -out " + cer).WaitForExit();

            // The password field plus the submit button's name and caption, as a browser sends
            // them when that button is clicked.
            var campos = new Dictionary<string, string> { { "txtPassword", "secreto" }, { "SubmitButton", "Subir archivos" } };
            var archivos = new Dictionary<string, string> { { "FileUpload1", cer }, { "FileUpload2", key } };

            // A session that ends before the files are sent saves nothing.
            string sesion = s.NuevaSesion(), pagina = "detalle_certificado.aspx?SId=" + sesion + "&RFC=" + Uri.EscapeDataString(rfc);
            string html = s.Get(pagina);
            // Deleting the session row after the page was served but before the post makes the
            // session end in between.
            s.Ejecuta("Delete From SACSesion Where SesionId = @p0", sesion);
            Assert.Contains("No existe la sesion", s.Envia(pagina, html, campos, archivos).Content.ReadAsStringAsync().Result);
            Assert.False(File.Exists(dir + rfc + ".cer"));
            Assert.Equal(0, Convert.ToInt32(s.Lee("Select Count(*) From SACOficinaSerie Where RFC = @p0 And CFDCertificado Is Not Null", rfc)));

            pagina = "detalle_certificado.aspx?SId=" + s.NuevaSesion() + "&RFC=" + Uri.EscapeDataString(rfc);
            html = s.Get(pagina);
            // The RFC is expected HTML-encoded on screen, so its '&' appears as &amp;.
            Assert.Contains(System.Net.WebUtility.HtmlEncode(rfc) + " - Emisor de prueba", html);
            var r = s.Envia(pagina, html, campos, archivos);

            Assert.Contains("Proceso terminado", r.Content.ReadAsStringAsync().Result);
            // The uploaded files land in the RFC's folder under the RFC's own name, byte for byte
            // equal to the sources.
            Assert.Equal(File.ReadAllBytes(cer), File.ReadAllBytes(dir + rfc + ".cer"));
            Assert.Equal(File.ReadAllBytes(key), File.ReadAllBytes(dir + rfc + ".key"));
            var certificado = new X509Certificate2(cer);
            // A count of 2 means both series got the certificate file name, the password, the
            // session user CAJERO1 and the validity dates, compared as MM/dd/yyyy text built from
            // the certificate's NotBefore and NotAfter.
            Assert.Equal(2, Convert.ToInt32(s.Lee("Select Count(*) From SACOficinaSerie Where RFC = @p0 And CFDCertificado = @p1 And CFDLlavePrivadaPass = 'secreto' And CapturoCambio = 'CAJERO1' And CFDCertificadoVigenteDesde = @p2 And CFDCertificadoVigenteHasta = @p3",
                rfc, rfc + ".cer", certificado.NotBefore.ToString("MM/dd/yyyy"), certificado.NotAfter.ToString("MM/dd/yyyy"))));
        }

        [Fact]
        public void DescargaElXmlPorUuid()
        {
            string oficina = Clave(), uuid = Guid.NewGuid().ToString().ToUpper(), dir = s.Carpeta + oficina + "/";
            Directory.CreateDirectory(dir + "2023/03");
            // The 2023/03 folder is the month of the CFD row's date, 5 March 2023, and the file
            // carries the CFD name F15 with an .xml extension.
            File.WriteAllText(dir + "2023/03/F15.xml", "<cfdi:Comprobante Serie=\"F\" Folio=\"15\" />");
            s.Ejecuta("Insert Into SACOficinaSerie (Oficina, Serie, CFDPathDirFormatosSalida) Values (@p0, 'F', @p1)", oficina, dir);
            s.Ejecuta("Insert Into SACConsolidaVtaCFD (Sucursal, Caja, CorteD, CorteT, Venta, Folio, SerieCFD, FacturaCFD, NombreCFD, FechaAlta, TimbradoFolioFiscal) Values (@p0, '1', '1', '1', '1', 1, 'F', '15', 'F15.pdf', @p1, @p2)",
                oficina, new DateTime(2023, 3, 5), uuid);

            // Clave carries the UUID stored as TimbradoFolioFiscal, and Param carries the office
            // and series whose output folder holds the file.
            string pagina = "baja_archivo_xml.aspx?SId=" + s.NuevaSesion() + "&Clave=" + uuid + "&Param=" + oficina + ",F";
            // Image buttons post their click coordinates as name.x and name.y, so these two fields
            // stand for a click on imgButton.
            var r = s.Envia(pagina, s.Get(pagina), new Dictionary<string, string> { { "imgButton.x", "4" }, { "imgButton.y", "4" } });

            // The response must offer the file under the name F15.xml and carry its content
            // unchanged.
            Assert.Equal("F15.xml", r.Content.Headers.ContentDisposition.FileName);
            Assert.Equal("<cfdi:Comprobante Serie=\"F\" Folio=\"15\" />", r.Content.ReadAsStringAsync().Result);
        }

        [Fact]
        public void EnviaLaFacturaTimbradaPorCorreoConSuPdfYXml()
        {
            // The sink listens on a free loopback port; leaving the using block stops the
            // listener.
            using (var sumidero = new SumideroSmtp())
            {
                string sucursal = Clave(), dir = s.Carpeta + sucursal + "/";
                Directory.CreateDirectory(dir + "2024/02");
                File.WriteAllText(dir + "2024/02/FAC21.pdf", "%PDF-1.4 factura");
                File.WriteAllText(dir + "2024/02/FAC21.xml", "<cfdi:Comprobante Folio=\"21\" />");
                // The office's mail settings point at the sink's port with SSL and TLS 1.2 off,
                // since the sink speaks plain SMTP.
                s.Ejecuta("Insert Into SACOficina (Clave, Serie, CorreoFactElect, NombreFactElect, AsuntoFactElect, TextoFactElect, MailServer, MailServerPort, MailEnableSsl, MailEnableTls12) Values (@p0, 'F', 'facturas@empresa.test', 'Empresa', 'Su factura', 'Gracias por su compra', '127.0.0.1', @p1, 0, 0)",
                    sucursal, sumidero.Puerto);
                // Branch and office share one key here, as do the series and customer rows below.
                s.Ejecuta("Insert Into SACSucursal (Sucursal, Oficina) Values (@p0, @p0)", sucursal);
                s.Ejecuta("Insert Into SACOficinaSerie (Oficina, Serie, CFDPathDirFormatosSalida) Values (@p0, 'F', @p1)", sucursal, dir);
                s.Ejecuta("Insert Into SACCliente (Clave, Oficina, Empresa, Email) Values (@p0, @p0, 'Cliente de prueba', 'cliente@correo.test')", sucursal);
                s.Ejecuta("Insert Into SACConsolidaVtaC (Sucursal, Caja, CorteD, CorteT, Venta, Fecha, Hora, Cliente, Moneda, NumFac, SerieCFD, FacturaCFD, Facturado, FechaFactura, AuxVta1) Values (@p0, '2', '3', '4', '5', @p1, @p1, @p0, 'PESOS', 21, 'F', '21', 1, @p1, 'T-77')",
                    sucursal, new DateTime(2024, 2, 9));
                s.Ejecuta("Insert Into SACConsolidaVtaCFD (Sucursal, Caja, CorteD, CorteT, Venta, Folio, SerieCFD, FacturaCFD, NombreCFD, FechaAlta, TimbradoFolioFiscal) Values (@p0, '2', '3', '4', '5', 1, 'F', '21', 'FAC21.pdf', @p1, 'UUID-21')",
                    sucursal, new DateTime(2024, 2, 9));

                string pagina = "EnviaCorreoConfirm.aspx?SId=" + s.NuevaSesion() + "&VtaC=" + sucursal + "-2-3-4-5";
                string html = s.Get(pagina);
                // The GET is expected to fill in the customer's address from SACCliente.
                Assert.Contains("cliente@correo.test", html);
                var r = s.Envia(pagina, html, new Dictionary<string, string> {
                    { "inNombreEnvia", "Cajero" }, { "inEnviaCorreo", "cajero@empresa.test" }, { "inNombrePara", "Cliente de prueba" },
                    { "inParaCorreo", "cliente@correo.test" }, { "inParaCorreoCC", "" }, { "inAsunto", "Su factura F21" }, { "inMensaje", "Saludos" }, { "Send", "Enviar" } });

                Assert.Contains("La factura se ha enviado", r.Content.ReadAsStringAsync().Result);
                // Single fails unless exactly one message reached the sink.
                string correo = sumidero.Mensajes.Single();
                Assert.Contains("To: cliente@correo.test", correo);
                Assert.Contains("Subject: Su factura F21", correo);
                Assert.Contains("filename=FAC21.pdf", correo);
                Assert.Contains("filename=FAC21.xml", correo);
                // Sending also records the address against the customer and invoice 21 in
                // SACClienteE.
                Assert.Equal(1, Convert.ToInt32(s.Lee("Select Count(*) From SACClienteE Where Cliente = @p0 And Email = 'cliente@correo.test' And FacturaCFD = '21'", sucursal)));
            }
        }
    }
}

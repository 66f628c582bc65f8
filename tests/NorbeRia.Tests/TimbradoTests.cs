/*
 * Drives the invoice, global invoice and credit note stamping pages with fresh data and checks
 * where each one stops. It also calls the dbSAC readers directly to check the concepts and tax
 * amounts they build. Page tests set up an office with Oficina and add a sale or global invoice.
 * They request the page with a new session, then inspect the page text, the CFDI log in
 * DirectorioDefault and the CFD tables, which must stay empty for the office. Direct tests open
 * connections from Sitio.Conexion, call the readers in stamping order and compare amounts worked
 * out by hand.
 */
using System;
using System.Data.SqlClient;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Dramerel.eFact.SDK4.CFDI;
using NorbeRia.dbSAC;
using UglyToad.PdfPig;
using Xunit;

namespace NorbeRia.Tests
{
    // The stamping pages (sale invoice, its confirm page, global invoice, credit note) end at the SDK's licence
    // check; behind it, the PDF and QR of a stamped receipt (Data/FAC21.xml) and the CFDI built from a sale.
    [Collection("Sitio")]
    public class TimbradoTests
    {
        readonly Sitio s;
        public TimbradoTests(Sitio sitio) { s = sitio; }

        /// <summary>
        /// The folder holding the solution, found once by walking up from the output folder.
        /// </summary>
        static readonly string Raiz = RaizDe(AppDomain.CurrentDomain.BaseDirectory);
        static string RaizDe(string d) { while (!File.Exists(Path.Combine(d, "EnterpriseApplications.sln"))) d = Path.GetDirectoryName(d.TrimEnd('/')); return d; }
        static string Clave() { return Guid.NewGuid().ToString("N").Substring(0, 10).ToUpper(); }
        static string Dato(string nombre) { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", nombre); }

        /// <summary>
        /// Reads a log file from the site's DirectorioDefault; the name is appended with no
        /// separator, so the configured folder must end in one.
        /// </summary>
        static string Bitacora(string nombre)
        {
            var config = XDocument.Load(Path.Combine(Raiz, "010_NorbeRia", "src", "Web.config"));
            return File.ReadAllText(config.Descendants("add").First(a => (string)a.Attribute("key") == "DirectorioDefault").Attribute("value").Value + nombre);
        }

        /// <summary>A new office (also its branch and customer) with series F: test CSD, the shipped stylesheets, folios 1 to <paramref name="folioFinal"/>.</summary>
        string Oficina(int folioFinal = 1000)
        {
            string of = Clave(), dir = s.Carpeta + of + "/";
            Directory.CreateDirectory(dir + "2024/02");
            File.Copy(Dato("csd.cer"), dir + "csd.cer");
            File.Copy(Dato("csd.key"), dir + "csd.key");
            // The shipped stylesheets are copied beside the CSD, so the series can name
            // Factura.xsl and NotaCredito.xsl by file name alone.
            foreach (string xsl in Directory.GetFiles(Path.Combine(Raiz, "010_NorbeRia", "Formatos"), "*.xsl")) File.Copy(xsl, dir + Path.GetFileName(xsl));
            s.Ejecuta("Insert Into SACOficina (Clave, Serie, CorreoFactElect, NombreFactElect, AsuntoFactElect, TextoFactElect, MailServer, MailServerPort, MailEnableSsl, MailEnableTls12) Values (@p0, 'F', 'facturas@empresa.test', 'Empresa', 'Factura', 'Gracias', '127.0.0.1', 25, 0, 0)", of);
            // Branch and office share the key; invoices use series F and credit notes series NC.
            s.Ejecuta("Insert Into SACSucursal (Sucursal, Oficina, Serie, SerieNCredito) Values (@p0, @p0, 'F', 'NC')", of);
            s.Ejecuta("Insert Into SACOficinaSerie (Oficina, Serie, SerieNCredito, RFC, Emisor, CP1, RegimenFiscalClave, CFDDirectorio, CFDPathDirFormatosSalida, CFDCertificado, CFDLlavePrivada, CFDLlavePrivadaPass, CFDxsl, CFDxslNT) " +
                "Values (@p0, 'F', 'NC', 'EKU9003173C9', 'Empresa de prueba', '26015', '601', @p1, @p1, 'csd.cer', 'csd.key', '12345678a', 'Factura.xsl', 'NotaCredito.xsl')", of, dir);
            // folioFinal sets the end of the folio range, which UnaSerieSinFoliosSeRechaza lowers
            // to 10.
            s.Ejecuta("Insert Into SACOficinaSerieF (Oficina, Serie, FolioInicial, FolioFinal, Llave) Values (@p0, 'F', 1, @p1, 'CLAVE-DE-LA-SERIE')", of, folioFinal);
            // The customer's Clave is the office key, which Venta and Global pass as Cliente.
            s.Ejecuta("Insert Into SACCliente (Clave, RFC, Oficina, Empresa, Email) Values (@p0, 'XAXX010101000', @p0, 'Cliente de prueba', 'cliente@correo.test')", of);
            return of;
        }

        /// <summary>Sale of-1-1-1-1: 2 x 50.00 at 16% VAT.</summary>
        void Venta(string of)
        {
            // Fecha, Hora and FechaFactura all take 9 February 2024 at 12:30, the month of the
            // office's 2024/02 folder; SubTotal 100 plus IvaIncluido 16 gives Total 116.
            s.Ejecuta("Insert Into SACConsolidaVtaC (Sucursal, Caja, CorteD, CorteT, Venta, Fecha, Hora, Cliente, Moneda, SubTotal, Total, IvaIncluido, MontoLetra, NumFac, FechaFactura, AuxVta1, FormaPago1) " +
                "Values (@p0, '1', '1', '1', '1', @p1, @p1, @p0, 'PESOS', 100, 116, 16, 'CIENTO DIECISEIS PESOS 00/100 M.N.', 0, @p1, 'T-1', '01')", of, new DateTime(2024, 2, 9, 12, 30, 0));
            // Row 1 of the sale: quantity 2 at price 50 with 16% VAT, unit H87 and product code
            // 01010101, which the concept test expects back.
            s.Ejecuta("Insert Into SACConsolidaVtaD (Sucursal, Caja, CorteD, CorteT, Venta, Renglon, Producto, ProductoNombre, Cantidad, Unidad, UnidadSAT, CodigoSAT, Precio, PorcIva) " +
                "Values (@p0, '1', '1', '1', '1', 1, 'P01', 'Producto uno', 2, 'PZA', 'H87', '01010101', 50, 16)", of);
        }

        /// <summary>Global invoice F7 of the office: one day's sales, 100.00 plus 16% VAT.</summary>
        void Global(string of)
        {
            // Header of F7: SubTotal1 100, IVA 16 and Total 116, with Meses 02 and Anio 2024 as
            // its period.
            s.Ejecuta("Insert Into SACFactC (Oficina, Serie, Factura, Sucursal, Cliente, RFC, Fecha, FechaAltaHora, SubTotal1, Total, IVA, Moneda, TolandeTro, MetodoDePago, FormaDePago, Periodicidad, Meses, Anio) " +
                "Values (@p0, 'F', '7', @p0, @p0, 'XAXX010101000', @p1, @p1, 100, 116, 16, 'PESOS', 'CIENTO DIECISEIS PESOS 00/100 M.N.', 'PUE', '01', '01', '02', 2024)", of, new DateTime(2024, 2, 9, 12, 0, 0));
            // A single detail row of quantity 1 and subtotal 100, all of it at 16% VAT.
            s.Ejecuta("Insert Into SACFactD (Oficina, Serie, Factura, Renglon, Producto, Nombre, CodigoSAT, Cantidad, SubTotal, SubTotalIva16) Values (@p0, 'F', '7', 1, 'T-1', 'Venta', '01010101', 1, 100, 100)", of);
        }

        [Theory]
        [InlineData("genera_cfdi.aspx?SId={0}&Folio={1},{1}-1-1-1-1,0,XAXX010101000,F")]
        [InlineData("genera_cfdi_confirm.aspx?SId={0}&Folio={1},{1}-1-1-1-1,0,XAXX010101000,F&Clave=1&Tipo=S")]
        public void FacturarUnaVentaTopaConLaLicencia(string pagina)
        {
            // Each run makes its own session, so its id in the log identifies this request.
            string of = Oficina(), sid = s.NuevaSesion();
            Venta(of);

            string html = s.Get(string.Format(pagina, sid, of));

            // Past the refused licence the page closes its connection, so reading the customer is what fails on screen.
            Assert.Contains("Error al obtener los datos del Cliente", html);
            // The licence refusal is written to CFDILog40.txt prefixed with the session id, which
            // lets the assertion tell this run's entry from others.
            Assert.Contains(sid + ".Licencia Inválida", Bitacora("CFDILog40.txt"));
            // Nothing is stamped, so no CFD row exists for the branch.
            Assert.Equal(0, Convert.ToInt32(s.Lee("Select Count(*) From SACConsolidaVtaCFD Where Sucursal = @p0", of)));
        }

        [Fact]
        public void FacturarUnaGlobalTopaConLaLicencia()
        {
            string of = Oficina();
            Global(of);

            string html = s.Get("genera_cfdi_factura_global.aspx?SId=" + s.NuevaSesion() + "&Folio=" + of + ",F,7");

            // Unlike the sale pages, this page shows the licence error itself.
            Assert.Contains("Error al Firmar el Comprobante.Licencia Inválida.", html);
            Assert.Equal(0, Convert.ToInt32(s.Lee("Select Count(*) From SACFactCFD Where Oficina = @p0", of)));
        }

        [Fact]
        public void UnaSerieSinFoliosSeRechaza()
        {
            // A range ending at 10 with a current invoice folio of 10 leaves no folio to hand out,
            // so the page stops before signing.
            string of = Oficina(folioFinal: 10);
            s.Ejecuta("Update SACOficinaSerie Set FacturaCFD = 10 Where Oficina = @p0", of);
            Global(of);

            string html = s.Get("genera_cfdi_factura_global.aspx?SId=" + s.NuevaSesion() + "&Folio=" + of + ",F,7");

            Assert.Contains("Error. Los Folios de la Serie 'F' se han terminado.", html);
        }

        [Fact]
        public void TimbrarUnaNotaDeCreditoTopaConLaLicencia()
        {
            string of = Oficina();
            // Credit note 3 for sale 9 with subtotal 50, VAT 8 and total 58 in series NC, related
            // to the UUID stamped in Data/FAC21.xml.
            s.Ejecuta("Insert Into SACNCreditoC (Sucursal, Caja, CorteD, CorteT, Venta, NCreditoC, Fecha, Hora, SubTotal, Total, IvaIncluido, Cliente, Moneda, MontoLetra, FormaPago1, AuxVta1, SerieCFD, RFCReceptor, UUIDCFDIRelacionado) " +
                "Values (@p0, '1', '1', '1', '9', 3, @p1, @p1, 50, 58, 8, @p0, 'PESOS', 'CINCUENTA Y OCHO PESOS 00/100 M.N.', '01', 'T-9', 'NC', 'XAXX010101000', 'B7EA75A8-59D5-4543-A053-82E24D2E84EF')", of, new DateTime(2024, 2, 10, 10, 0, 0));
            // One returned item, 1 × 50 at 16%, which accounts for the header's 8.
            s.Ejecuta("Insert Into SACNCreditoD (Sucursal, Caja, CorteD, CorteT, Venta, Renglon, ProductoNombre, Cantidad, Precio, PorcIva) Values (@p0, '1', '1', '1', '9', 1, 'Devolucion', 1, 50, 16)", of);

            // Folio: the branch key followed by the four sale keys 1, 1, 1, 9.
            string html = s.Get("genera_cfdi_nota_credito.aspx?SId=" + s.NuevaSesion() + "&Folio=" + of + ",1,1,1,9");

            Assert.Contains("Error al Firmar el Comprobante.Licencia Inválida.", html);
            Assert.Equal(0, Convert.ToInt32(s.Lee("Select Count(*) From SACNCreditoCFD Where Sucursal = @p0", of)));
        }

        [Fact]
        public void UnaGlobalYaTimbradaRehaceSuPdfConElQr()
        {
            string of = Oficina(), dir = s.Carpeta + of + "/2024/02/";
            Global(of);
            // The stamped XML under the name G7 and a SACFactCFD row make F7 count as already
            // stamped, so the page is expected to rebuild the PDF from the XML.
            File.Copy(Dato("FAC21.xml"), dir + "G7.xml");
            s.Ejecuta("Insert Into SACFactCFD (Oficina, Serie, Factura, NombreCFDI, FechaTimbrado) Values (@p0, 'F', '7', 'G7.pdf', @p1)", of, new DateTime(2024, 2, 9));

            string html = s.Get("genera_cfdi_factura_global.aspx?SId=" + s.NuevaSesion() + "&Folio=" + of + ",F,7");

            Assert.Contains("Se se ha generado el Archivo de la Factura Electrónica de forma correcta", html);
            string uuid = "B7EA75A8-59D5-4543-A053-82E24D2E84EF";
            using (var pdf = PdfDocument.Open(dir + "G7.pdf"))
            {
                // PdfPig extracts each page's text; joining them lets a value be found on any
                // page.
                string texto = string.Join("\n", pdf.GetPages().Select(p => p.Text));
                Assert.Contains("Folio fiscal: " + uuid, texto);
                Assert.Contains("Subtotal: 100.00", texto);
                Assert.Contains("Total: 116.00", texto);
                Assert.Contains("CIENTO DIECISEIS PESOS 00/100 M.N.", texto);
            }
            // The fe parameter of the SAT verification URL is the last eight characters of the
            // receipt's seal, and tt is the total 116.
            string sello = XDocument.Load(dir + "G7.xml").Root.Attribute("Sello").Value;
            // The QR is a JPEG named after the UUID in the same month folder; ZXing decodes it
            // back to the URL.
            using (var qr = (Bitmap)Image.FromFile(dir + uuid + ".jpg"))
                Assert.Equal("https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx?id=" + uuid + "&re=EKU9003173C9&rr=XAXX010101000&tt=116&fe=" + sello.Substring(sello.Length - 8),
                    new ZXing.BarcodeReader().Decode(qr).Text);
            // Only the office folder itself is searched, not its month folders; any temporary
            // stylesheet made for the run must be gone.
            Assert.Empty(Directory.GetFiles(s.Carpeta + of, "*Temp*.xsl"));
        }

        [Fact]
        public void LaVentaYSusRenglonesFormanElComprobante()
        {
            string of = Oficina();
            Venta(of);
            var vtac = new SACVtaC();
            var vtad = new SACVtaD();
            // The Comprobante is filled the way a stamping run fills it: concepts first, then
            // transferred taxes.
            var cfdi = new Comprobante();
            using (var c = new SqlConnection(Sitio.Conexion))
            using (var d = new SqlConnection(Sitio.Conexion))
            {
                c.Open(); d.Open();
                vtac.LeeVtaC(of, "1", "1", "1", "1", c, d);
                // LeeConceptos also leaves the per-rate subtotals and bases in vtad's properties,
                // which are read as arguments of LeeImpuestos, so it must run first.
                cfdi.Conceptos = vtad.LeeConceptos(of, "1", "1", "1", "1", Globales.TipoIva, c, d);
                cfdi.Impuestos.Traslados = vtad.LeeImpuestos(of, "1", "1", "1", "1",
                    vtad.PorcIEPS01, vtad.PorcIEPS02, vtad.PorcIEPS03, vtad.PorcIEPS04, vtad.PorcIEPS05,
                    vtad.SubTotalIva16, vtad.SubTotalIEPS01, vtad.SubTotalIEPS02, vtad.SubTotalIEPS03, vtad.SubTotalIEPS04, vtad.SubTotalIEPS05,
                    vtad.ExisteIvaCero, vtad.SubTotalIvaCero, vtad.SubTotalIva8,
                    vtad.BaseIva16, vtad.BaseIEPS01, vtad.BaseIEPS02, vtad.BaseIEPS03, vtad.BaseIEPS04, vtad.BaseIEPS05, vtad.BaseIva8, vtad.BaseIvaCero, vtad.BaseIvaExento, c);
            }

            // Each reader reports failure through its own error string; all three must be empty.
            Assert.Equal("", vtac.Error + vtad.ErrorC + vtad.ErrorI);
            Assert.Equal(100m, vtac.SubTotal);
            Assert.Equal(116m, vtac.Total);
            Assert.Equal(16m, vtac.TotalImpuestosTrasladados);
            Assert.Equal("CIENTO DIECISEIS PESOS 00/100 M.N.", vtac.TolandeTro);
            var concepto = Assert.Single(cfdi.Conceptos);
            // Quantity 2 at 50 gives an amount of 100.
            Assert.Equal(("01010101", "H87", "Producto uno", 2m, 50m, 100m), (concepto.ClaveProdServ, concepto.ClaveUnidad, concepto.Descripcion, concepto.Cantidad, concepto.ValorUnitario, concepto.Importe));
            var iva = Assert.Single(concepto.Impuestos.Traslados);
            // Tax 002 on base 100 at 16% gives 16, both for the concept and for the receipt as a
            // whole.
            Assert.Equal(("002", 100m, 16m), (iva.Impuesto, iva.Base, iva.Importe));
            var total = Assert.Single(cfdi.Impuestos.Traslados);
            Assert.Equal(("002", 100m, 16m), (total.Impuesto, total.Base, total.Importe));
            Assert.Equal(16m, vtad.TotalImpuestoTrasladado);
        }

        [Fact]
        public void CadaRenglonLlevaLaBaseDeSuPropioImporte()
        {
            // 10.00 with 8% IEPS and 16% VAT, then 10.33 with VAT only.
            string of = Oficina();
            // Both rows go in one multi-row insert; LeeConceptos needs no header row for them.
            s.Ejecuta("Insert Into SACConsolidaVtaD (Sucursal, Caja, CorteD, CorteT, Venta, Renglon, Producto, ProductoNombre, Cantidad, Precio, PorcIva, IepsPorc) " +
                "Values (@p0, '1', '1', '1', '1', 1, 'P01', 'Uno', 1, 10, 16, 8), (@p0, '1', '1', '1', '1', 2, 'P02', 'Dos', 1, 10.33, 16, 0)", of);
            var vtad = new SACVtaD();
            using (var c = new SqlConnection(Sitio.Conexion))
            using (var d = new SqlConnection(Sitio.Conexion))
            {
                c.Open(); d.Open();
                var traslados = vtad.LeeConceptos(of, "1", "1", "1", "1", Globales.TipoIva, c, d).SelectMany(x => x.Impuestos.Traslados);
                // Row 1: IEPS (003) at 8% of 10 is 0.80, and VAT (002) is taken on 10 + 0.80 =
                // 10.80, whose 16% is 1.728, rounded to 1.73. Row 2: 16% of 10.33 is 1.6528,
                // rounded to 1.65.
                Assert.Equal(new[] { ("003", 10m, 0.80m), ("002", 10.80m, 1.73m), ("002", 10.33m, 1.65m) }, traslados.Select(t => (t.Impuesto, t.Base, t.Importe)));
            }
            // BaseIva16 adds each row's own VAT base: 10.80 + 10.33 = 21.13.
            Assert.Equal(21.13m, vtad.BaseIva16);
        }

        [Fact]
        public void ElRenglonDeUnaNotaConDescuentoCuadraConSuImporte()
        {
            string of = Oficina();
            s.Ejecuta("Insert Into SACNCreditoD (Sucursal, Caja, CorteD, CorteT, Venta, Renglon, ProductoNombre, Cantidad, Precio, PorcDesc, PorcIva) Values (@p0, '1', '1', '1', '9', 1, 'Devolucion', 3, 10, 5, 16)", of);
            using (var c = new SqlConnection(Sitio.Conexion))
            using (var d = new SqlConnection(Sitio.Conexion))
            {
                c.Open(); d.Open();
                // Three at 10 gives an amount of 30; the 5% discount on it, 1.50, is reported
                // separately and does not lower the unit value.
                var concepto = Assert.Single(new SACNCredD().LeeConceptos(of, "1", "1", "1", "9", Globales.TipoIva, c, d));
                Assert.Equal((10m, 30m, 1.50m), (concepto.ValorUnitario, concepto.Importe, concepto.Descuento));
            }
        }

        [Fact]
        public void ElRenglonDeUnaGlobalConVariasPiezasCuadraConSuImporte()
        {
            string of = Oficina();
            // The global detail stores SubTotal 90 after a discount of 10 on 2 pieces.
            s.Ejecuta("Insert Into SACFactD (Oficina, Serie, Factura, Renglon, Producto, Nombre, Cantidad, SubTotal, Descuento, SubTotalIva16) Values (@p0, 'F', '8', 1, 'T-1', 'Venta', 2, 90, 10, 90)", of);
            using (var c = new SqlConnection(Sitio.Conexion))
            {
                c.Open();
                // One open connection is passed as both of the reader's connections.
                var concepto = Assert.Single(new SACFactD().LeeConceptos(of, "F", "8", Globales.TipoIva, c, c));
                // Importe is the subtotal plus the discount, 90 + 10 = 100, and the unit value is
                // 100 / 2 = 50.
                Assert.Equal((2m, 50m, 100m, 10m), (concepto.Cantidad, concepto.ValorUnitario, concepto.Importe, concepto.Descuento));
            }
        }
    }
}

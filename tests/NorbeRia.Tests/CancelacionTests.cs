/*
 * Tests cancellation of stamped invoices in two ways. The two cancellation pages are expected to
 * stop at the licence check and leave no row marked cancelled. Calling the dbSAC cancellation
 * updates directly must clear the sale's invoice fields and flag the CFD rows. Page tests build a
 * fresh office with Oficina, so its folder, CSD files and series rows exist, then insert the CFD
 * row the page looks up by folio. Every key is a new random one, so one test's rows never match
 * another's queries, and the shared Sitio fixture can remove them afterwards.
 */
using System;
using System.Data.SqlClient;
using System.IO;
using Xunit;

namespace NorbeRia.Tests
{
    // Cancelling a sale invoice (cancelacioncfdi.aspx) and a global invoice (genera_cfdi_factura_global_cancelacion.aspx).
    // Data/FAC21.xml: a CFDI 4.0 sealed with the SDK tests' test CSD (Data/csd.*) and stamped by the Services stand-in.
    [Collection("Sitio")]
    public class CancelacionTests
    {
        /// <summary>
        /// The single fixture instance that xUnit hands to every class in the Sitio collection.
        /// </summary>
        readonly Sitio s;
        public CancelacionTests(Sitio sitio) { s = sitio; }

        /// <summary>
        /// Ten upper-case hex characters from a new GUID, used as a fresh office or branch key so
        /// each test's rows are its own.
        /// </summary>
        static string Clave() { return Guid.NewGuid().ToString("N").Substring(0, 10).ToUpper(); }
        /// <summary>
        /// Path of a file under Data in the test output folder, where the CSD and the stamped XML
        /// are copied from.
        /// </summary>
        static string Dato(string nombre) { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", nombre); }

        /// <summary>A new office with series F: its CSD, licence range, and the stamped XML of February 2024 as <paramref name="xml"/>.</summary>
        string Oficina(string xml = null)
        {
            // The office folder sits under the fixture's temporary folder, which Sitio deletes on
            // dispose; the 2024/02 subfolder is the month of the February 2024 dates the tests
            // insert.
            string oficina = Clave(), dir = s.Carpeta + oficina + "/";
            Directory.CreateDirectory(dir + "2024/02");
            File.Copy(Dato("csd.cer"), dir + "csd.cer");
            File.Copy(Dato("csd.key"), dir + "csd.key");
            // The same stamped XML is copied under whatever name the caller passes, e.g. FAC21.xml
            // for the sale invoice and G5.xml for the global one.
            if (xml != null) File.Copy(Dato("FAC21.xml"), dir + "2024/02/" + xml);
            // The series row points both the CFD folder and the output folder at the office folder
            // and names the copied CSD files by their bare names.
            s.Ejecuta("Insert Into SACOficinaSerie (Oficina, Serie, RFC, CFDDirectorio, CFDPathDirFormatosSalida, CFDCertificado, CFDLlavePrivada, CFDLlavePrivadaPass) Values (@p0, 'F', 'EKU9003173C9', @p1, @p1, 'csd.cer', 'csd.key', '12345678a')", oficina, dir);
            // Folio range 1 to 1000 for series F, which covers folios 21 and 5 used below.
            s.Ejecuta("Insert Into SACOficinaSerieF (Oficina, Serie, FolioInicial, FolioFinal, Llave) Values (@p0, 'F', 1, 1000, 'CLAVE-DE-LA-SERIE')", oficina);
            return oficina;
        }

        [Fact]
        public void CancelarUnaFacturaDeVentaTimbradaTopaConLaLicencia()
        {
            string suc = Oficina("FAC21.xml");
            s.Ejecuta("Insert Into SACConsolidaVtaCFD (Sucursal, Caja, CorteD, CorteT, Venta, Folio, SerieCFD, FacturaCFD, NombreCFD, FechaAlta) Values (@p0, '1', '2', '3', '4', 1, 'F', '21', 'FAC21.pdf', @p1)", suc, new DateTime(2024, 2, 9));

            // The folio packs the key twice, since office and branch share it here, then the sale
            // keys 1-2-3-4, series F and invoice 21, all matching the row just inserted.
            string html = s.Get("cancelacioncfdi.aspx?SId=" + s.NuevaSesion() + "&Folio=" + suc + "-" + suc + "-1-2-3-4-F-21");

            Assert.Contains("Error al cancelar el Folio Electónico", html);
            Assert.Contains("Licencia Inválida.", html);
            // No row of this branch may end up cancelled or pending cancellation once the licence
            // is refused.
            Assert.Equal(0, Convert.ToInt32(s.Lee("Select Count(*) From SACConsolidaVtaCFD Where Sucursal = @p0 And (CFDCancelado = 1 Or SolicitudCancelacion = 1)", suc)));
        }

        [Fact]
        public void CancelarUnaFacturaGlobalTimbradaTopaConLaLicencia()
        {
            string oficina = Oficina("G5.xml");
            s.Ejecuta("Insert Into SACFactCFD (Oficina, Serie, Factura, NombreCFDI, FechaTimbrado) Values (@p0, 'F', '5', 'G5.pdf', @p1)", oficina, new DateTime(2024, 2, 9));

            // Here the folio is comma-separated: office, series, invoice.
            string html = s.Get("genera_cfdi_factura_global_cancelacion.aspx?SId=" + s.NuevaSesion() + "&Folio=" + oficina + ",F,5");

            Assert.Contains("Error al cancelar el Folio Electónico", html);
            // This page returns the accented message HTML-encoded, so the assertion looks for the
            // entity form.
            Assert.Contains("Licencia Inv&#225;lida.", html);
            Assert.Equal(0, Convert.ToInt32(s.Lee("Select Count(*) From SACFactCFD Where Oficina = @p0 And CFDICancelado = 1", oficina)));
        }

        [Theory]
        [InlineData("cancelacioncfdi.aspx?Folio={0}-{0}-1-2-3-9-F-99", "sacvtacfd.LeeVtaCFD. Error al obtener Folio Electónico Existente")]
        [InlineData("genera_cfdi_factura_global_cancelacion.aspx?Folio={0},F,99", "sacfactcfd.LeeFactCFD. Error al obtener Folio Electónico Existente")]
        public void UnFolioSinFacturaTimbradaSeReporta(string pagina, string aviso)
        {
            // Invoice 99 and sale 9 have no rows, so each page fails while reading the existing
            // electronic folio and names its data class; Oficina() is called without an XML, so
            // the office exists but holds no stamped file.
            Assert.Contains(aviso, s.Get(string.Format(pagina, Oficina()) + "&SId=" + s.NuevaSesion()));
        }

        [Fact]
        public void ElAcuseDelSatDaElEstatusDelUuid()
        {
            // A cancellation acknowledgement in the SAT namespace with a single folio; the test
            // expects LeeXmlCanc to expose that folio's EstatusUUID text unchanged.
            string acuse = s.Carpeta + Clave() + "Canc.xml";
            File.WriteAllText(acuse, "<Acuse xmlns=\"http://cancelacfd.sat.gob.mx\" Fecha=\"2024-02-10T10:00:00\" RfcEmisor=\"EKU9003173C9\">"
                + "<Folios><UUID>B7EA75A8-59D5-4543-A053-82E24D2E84EF</UUID><EstatusUUID>201</EstatusUUID></Folios></Acuse>");
            var xml = new Xml();
            xml.LeeXmlCanc(acuse);
            Assert.Equal("201", xml.EstatusUUID);
        }

        [Fact]
        public void CanceladaLaFacturaDeVentaLaVentaQuedaSinFacturar()
        {
            string suc = Clave();
            // A sale already invoiced as F21, with every invoice field filled so the test can see
            // each one cleared.
            s.Ejecuta("Insert Into SACConsolidaVtaC (Sucursal, Caja, CorteD, CorteT, Venta, NumFac, SerieCFD, FacturaCFD, Facturado, FechaFactura, FechaCFD, HoraCFD, RFCReceptor) Values (@p0, '1', '2', '3', '4', 21, 'F', '21', 1, @p1, @p1, '12:30:00', 'XAXX010101000')", suc, new DateTime(2024, 2, 9));
            s.Ejecuta("Insert Into SACConsolidaVtaCFD (Sucursal, Caja, CorteD, CorteT, Venta, Folio, SerieCFD, FacturaCFD, NombreCFD, FechaAlta) Values (@p0, '1', '2', '3', '4', 1, 'F', '21', 'FAC21.pdf', @p1)", suc, new DateTime(2024, 2, 9));

            using (var c = new SqlConnection(Sitio.Conexion))
            {
                c.Open();
                var vtac = new dbSAC.SACVtaC();
                var vtacfd = new dbSAC.SACVtaCFD();
                vtac.ActualizaVtaCCancelacion(suc, "1", "2", "3", "4", "F", "21", c);
                vtacfd.ActualizaVtaCFDCancelacion(suc, "1", "2", "3", "4", "F", "21", "02", "Cancelado", c);
                // Concatenating the two Error strings checks both at once: the result is empty
                // only if neither update reported anything.
                Assert.Equal("", vtac.Error + vtacfd.Error);
            }

            Assert.Equal(1, Convert.ToInt32(s.Lee("Select Count(*) From SACConsolidaVtaC Where Sucursal = @p0 And Facturado = 0 And NumFac = 0 And FacturaCFD Is Null And FechaFactura Is Null And FechaCFD Is Null And HoraCFD Is Null And RFCReceptor Is Null", suc)));
            // The cancel date must equal the day the test runs, and the motive key and SAT status
            // are stored as passed.
            Assert.Equal(1, Convert.ToInt32(s.Lee("Select Count(*) From SACConsolidaVtaCFD Where Sucursal = @p0 And CFDCancelado = 1 And CFDCanceladoFecha = @p1 And CFDCanceladoHora Is Not Null And MotivoCancelacionClave = '02' And EstatusSAT = 'Cancelado'", suc, DateTime.Today)));
        }

        [Fact]
        public void CanceladaLaFacturaGlobalQuedaMarcadaComoCancelada()
        {
            string oficina = Clave();
            // The SACFactC and SACFactCFD rows share office, series and invoice, the three keys
            // both updates receive.
            s.Ejecuta("Insert Into SACFactC (Oficina, Serie, Factura, Fecha) Values (@p0, 'F', '5', @p1)", oficina, new DateTime(2024, 2, 9));
            s.Ejecuta("Insert Into SACFactCFD (Oficina, Serie, Factura, NombreCFDI, FechaTimbrado) Values (@p0, 'F', '5', 'G5.pdf', @p1)", oficina, new DateTime(2024, 2, 9));

            using (var c = new SqlConnection(Sitio.Conexion))
            {
                c.Open();
                var factc = new dbSAC.SACFactC();
                var factcfd = new dbSAC.SACFactCFD();
                factc.ActualizaFactCCancelacion(oficina, "F", "5", c);
                factcfd.ActualizaFactCFDCancelacion(oficina, "F", "5", c);
                Assert.Equal("", factc.Error + factcfd.Error);
            }

            // The header row keeps its flag in CFDCancelado but its date in CFDICanceladoFecha;
            // the CFD row uses the CFDI prefix for both.
            Assert.Equal(1, Convert.ToInt32(s.Lee("Select Count(*) From SACFactC Where Oficina = @p0 And CFDCancelado = 1 And CFDICanceladoFecha Is Not Null", oficina)));
            Assert.Equal(1, Convert.ToInt32(s.Lee("Select Count(*) From SACFactCFD Where Oficina = @p0 And CFDICancelado = 1 And CFDICanceladoFecha Is Not Null And CFDICanceladoHora Is Not Null", oficina)));
        }
    }
}

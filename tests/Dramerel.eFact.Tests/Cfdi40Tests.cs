/*
 * Tests of the CFDI 4.0 API (SDK4), plus helpers that the other test classes also call. Dato
 * resolves files under the Data folder, Csd loads the test seal certificate, Qr decodes a QR image
 * with ZXing, and Nuevo builds an unsigned 4.0 invoice. Most tests seal Nuevo()'s receipt with
 * FirmarComprobante and then save, reload, verify or render it. Nuevo returns a new object on each
 * call, so a test that edits its receipt leaves the others unaffected.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Dramerel.eFact.SDK.Comun;
using Dramerel.eFact.SDK4;
using E4 = Dramerel.eFact.SDK4.eFact;
using Dramerel.eFact.SDK4.CFDI;
using Xunit;

namespace Dramerel.eFact.Tests
{
    public class Cfdi40Tests
    {
        /// <summary>
        /// Resolves against the AppDomain base folder, not the working directory, so the Data files
        /// have to sit beside the test assembly.
        /// </summary>
        internal static string Dato(string nombre) => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", nombre);
        // Data/csd.cer y csd.key: un CSD sólo de prueba hecho con openssl (número de certificado al estilo del SAT, llave PKCS#8 cifrada).
        internal static CertificadoSelloDigital Csd() => CertificadoSelloDigital.CargarDesdeArchivo(Dato("csd.cer"), Dato("csd.key"), "12345678a");
        /// <summary>El texto que lleva la imagen QR de un archivo.</summary>
        internal static string Qr(string archivo)
        {
            // The bitmap is disposed once the text is read. ZXing's Decode gives null when it
            // finds no code, so .Text then throws and the calling test fails.
            using (var imagen = new System.Drawing.Bitmap(archivo))
                return new ZXing.BarcodeReader().Decode(imagen).Text;
        }

        /// <summary>
        /// Two concepts of 100.00 and 200.00, each with 16% IVA: importe * 0.16m gives 16.00 and
        /// 32.00. The receipt-level transfer holds Base 300.00 and Importe 48.00, so SubTotal
        /// 300.00 + 48.00 = Total 348.00. CalculaTotalImpuestosTrasladados is called after that
        /// transfer is added, and the sealing test expects 48.00 from it.
        /// </summary>
        internal static Comprobante Nuevo()
        {
            var c = new Comprobante { Serie = "A", Folio = "15", Fecha = new DateTime(2024, 3, 1, 10, 30, 0), FormaPago = "01", SubTotal = 300.00m, Moneda = "MXN", Total = 348.00m, Exportacion = "01", MetodoPago = "PUE", LugarExpedicion = "64000" };
            // The type is given as the word "ingreso", and the sealed chain shows it stored as I.
            c.AgregarTipoDeComprobante("ingreso");
            c.Emisor = new ComprobanteEmisor { Rfc = "EKU9003173C9", Nombre = "ESCUELA KEMPER URGATE", RegimenFiscal = "601" };
            c.Receptor = new ComprobanteReceptor { Rfc = "XAXX010101000", Nombre = "PUBLICO EN GENERAL", DomicilioFiscalReceptor = "64000", RegimenFiscalReceptor = "616", UsoCFDI = "S01" };
            foreach (var (desc, importe) in new[] { ("Tornillo", 100.00m), ("Tuerca", 200.00m) })
            {
                var con = new ComprobanteConcepto { ClaveProdServ = "31161500", Cantidad = 1, ClaveUnidad = "H87", Descripcion = desc, ValorUnitario = importe, Importe = importe, ObjetoImp = "02" };
                con.Impuestos = new ComprobanteConceptoImpuestos { Traslados = new List<ComprobanteConceptoImpuestosTraslado> { new ComprobanteConceptoImpuestosTraslado { Base = importe, Impuesto = "002", TipoFactor = "Tasa", TasaOCuota = "0.160000", Importe = importe * 0.16m, ImporteSpecified = true } } };
                c.AgregarConcepto(con);
            }
            c.Impuestos.Traslados.Add(new ComprobanteImpuestosTraslado { Base = 300.00m, Impuesto = "002", TipoFactor = "Tasa", TasaOCuota = "0.160000", Importe = 48.00m });
            c.CalculaTotalImpuestosTrasladados();
            return c;
        }

        [Fact]
        public void ConstruyeSellaGuardaYCargaUnCfdi40()
        {
            var sellado = E4.FirmarComprobante(Csd(), Nuevo());
            string archivo = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
            sellado.GuardarArchivo(archivo, false);
            // Cada traslado, de concepto y del comprobante, lleva la tasa y el importe asignados.
            Assert.Equal(3, System.Text.RegularExpressions.Regex.Matches(File.ReadAllText(archivo), "<cfdi:Traslado [^>]*TasaOCuota=\"0.160000\" Importe=\"").Count);

            var cargado = Comprobante.CargarArchivo(archivo);
            File.Delete(archivo);
            Assert.Equal(2, cargado.Conceptos.Count);
            Assert.Equal(348.00m, cargado.Total);
            Assert.Equal(48.00m, cargado.Impuestos.TotalImpuestosTrasladados);
            // The sealing call fills NoCertificado from csd.cer, and the same number appears in
            // the chain.
            Assert.Equal("30001000000500003416", cargado.NoCertificado);
            // Only the start of the chain is checked, up to the emisor RFC. Exportacion 01 follows
            // the type I.
            Assert.StartsWith("||4.0|A|15|2024-03-01T10:30:00|01|30001000000500003416|300.00|MXN|348.00|I|01|PUE|64000|EKU9003173C9|", cargado.CadenaOriginal);
            Assert.Contains("xmlns:cfdi=\"http://www.sat.gob.mx/cfd/4\"", cargado.Serialize(false));
        }

        [Fact]
        public void ElSelloSeVerificaConElCertificadoYFallaSiCambiaUnAtributo()
        {
            var sellado = E4.FirmarComprobante(Csd(), Nuevo());
            // The seal is checked both on the object and on its serialized XML.
            Assert.True(E4.ValidarSello(sellado));
            Assert.True(E4.ValidarSelloByXML(sellado.Serialize(false)));

            sellado.Receptor.Nombre = "OTRO RECEPTOR";
            // Only the receptor name changes after sealing, and the check must now fail. This
            // shows that ValidarSello uses the receipt's current fields, not the ones present when
            // it was sealed.
            Assert.False(E4.ValidarSello(sellado));
        }

        [Fact]
        public void CargarArchivoRechazaUnComprobanteQueNoCumpleElEsquema()
        {
            string archivo = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
            Nuevo().GuardarArchivo(archivo, false);   // sin Sello, NoCertificado ni Certificado
            var ex = Assert.Throws<Exception>(() => Comprobante.CargarArchivo(archivo));
            File.Delete(archivo);
            // The schema error from the loader must name the missing Sello.
            Assert.Contains("Sello", ex.Message);
        }
    
        [Fact]
        public void UnComplementoEnCadenaSinCerrarSeReporta()
        {
            // The complement string opens LeyendasFiscales but never closes it, and the call must
            // report this as an XmlException.
            Assert.Throws<System.Xml.XmlException>(() => Nuevo().AgregarComplementoCadenaXML("<leyendasFisc:LeyendasFiscales xmlns:leyendasFisc=\"http://www.sat.gob.mx/leyendasFiscales\" version=\"1.0\"><leyendasFisc:Leyenda textoLeyenda=\"Pago en parcialidades\"/>"));
        }

        [Fact]
        public void ElQrDeUnComprobanteTimbradoSeGuardaComoImagen()
        {
            var c = E4.FirmarComprobante(Csd(), Nuevo());
            // SelloCFD is the receipt's own seal, so the QR's fe part can be computed in the
            // assert as the last eight characters of c.Sello.
            c.AgregarComplementoTimbre(new TimbreFiscalDigital { UUID = "AD662D33-6934-459C-A128-BDF0393E0F44", FechaTimbrado = new DateTime(2024, 3, 1, 10, 31, 0), RfcProvCertif = "SAT970701NN3", SelloCFD = c.Sello, NoCertificadoSAT = "30001000000400002495", SelloSAT = "X" });
            string archivo = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".png");
            E4.GenerarQC(c, archivo, FormatoQR.PNG);
            // tt is the total 348.00 written without decimals.
            Assert.Equal("https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx?&id=AD662D33-6934-459C-A128-BDF0393E0F44&re=EKU9003173C9&rr=XAXX010101000&tt=348&fe="
                + c.Sello.Substring(c.Sello.Length - 8), Qr(archivo));
            File.Delete(archivo);
        }

        [Fact]
        public void ElCodigoDeBarrasEsUnaImagenPngConLaFuenteCode39()
        {
            // GetBarcode returns the PNG as Base64 text, which is decoded here before loading it
            // as a bitmap.
            byte[] png = Convert.FromBase64String(E4.GetBarcode("A15"));
            using (var imagen = new System.Drawing.Bitmap(new MemoryStream(png)))
            {
                // The assert expects 35 pixels of width for each of the three characters of "A15".
                Assert.Equal(3 * 35, imagen.Width);
                int negros = 0;
                // Row 25 is scanned across the full width, and each pixel with brightness below
                // 0.5 counts as dark.
                for (int x = 0; x < imagen.Width; x++) if (imagen.GetPixel(x, 25).GetBrightness() < 0.5f) negros++;
                Assert.True(negros > 20, negros.ToString());   // barras, no texto
            }
        }
}
}

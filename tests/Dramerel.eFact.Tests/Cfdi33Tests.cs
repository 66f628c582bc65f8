/*
 * Round-trip tests for CFDI 3.3 and 3.2 receipts. Each test builds a receipt, or writes one as raw
 * XML, then saves it, loads it back and compares the serialized XML and the original chain
 * (CadenaOriginal) with literal expected strings. Where the receipt has a stamp, its chain is
 * compared too. The 3.3 tests use SDK3 and the 3.2 test uses the older SDK API. The QR checks
 * decode the generated image through Cfdi40Tests.Qr, so they depend on that helper. Each test
 * writes under a GUID-named temp path, so runs do not share files.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Dramerel.eFact.SDK3.CFDI;
using Xunit;

namespace Dramerel.eFact.Tests
{
    public class Cfdi33Tests
    {
        [Fact]
        public void UnCfdi33SeGuardaSeCargaYDaSuQr()
        {
            // A payroll receipt (TipoDeComprobante "N") with no taxes. Its seal is set by hand so
            // the QR's fe part is predictable: the last eight characters of
            // "SELLOQRDEPRUEBA12345678" are 12345678, which the QR assert expects.
            var c = new Comprobante { Serie = "N", Folio = "7", Fecha = new DateTime(2021, 5, 14, 9, 0, 0), SubTotal = 1000.00m, Moneda = "MXN", Total = 1000.00m, TipoDeComprobante = "N", MetodoPago = "PUE", LugarExpedicion = "64000", Sello = "SELLOQRDEPRUEBA12345678" };
            c.Emisor = new ComprobanteEmisor { Rfc = "EKU9003173C9", Nombre = "ESCUELA KEMPER URGATE", RegimenFiscal = "601" };
            c.Receptor = new ComprobanteReceptor { Rfc = "XOJI740919U48", Nombre = "INGRID XODAR JIMENEZ", UsoCFDI = "P01" };
            c.Conceptos.Add(new ComprobanteConcepto { ClaveProdServ = "84111505", Cantidad = 1, ClaveUnidad = "ACT", Descripcion = "Pago de nómina", ValorUnitario = 1000.00m, Importe = 1000.00m });
            // SelloSAT "X" does not appear in the expected stamp chain below. That 1.1 chain holds
            // only the version, UUID, FechaTimbrado, RfcProvCertif, SelloCFD and NoCertificadoSAT.
            c.AgregarComplementoTimbre(new TimbreFiscalDigital { UUID = "6F6E4A1B-2C3D-4E5F-8A9B-0C1D2E3F4A5B", FechaTimbrado = new DateTime(2021, 5, 14, 9, 1, 0), RfcProvCertif = "SAT970701NN3", SelloCFD = "SELLOQRDEPRUEBA12345678", NoCertificadoSAT = "30001000000400002495", SelloSAT = "X" });

            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(dir);
            c.GuardarArchivo(Path.Combine(dir, "n7.xml"), true);
            var cargado = Comprobante.CargarArchivo(Path.Combine(dir, "n7.xml"));
            Assert.DoesNotContain("cfdi:Impuestos", File.ReadAllText(Path.Combine(dir, "n7.xml")));   // un recibo de nómina sin impuestos no lleva el nodo
            // The seal is not part of the expected chain. The amounts keep two decimals (1000.00),
            // Cantidad is written as 1, and the missing Impuestos node adds no fields.
            Assert.Equal("||3.3|N|7|2021-05-14T09:00:00|1000.00|MXN|1000.00|N|PUE|64000|EKU9003173C9|ESCUELA KEMPER URGATE|601|XOJI740919U48|INGRID XODAR JIMENEZ|P01|84111505|1|ACT|Pago de nómina|1000.00|1000.00||", cargado.CadenaOriginal);
            var timbre = TimbreFiscalDigital.Deserialize(cargado);
            Assert.Equal("||1.1|6F6E4A1B-2C3D-4E5F-8A9B-0C1D2E3F4A5B|2021-05-14T09:01:00|SAT970701NN3|SELLOQRDEPRUEBA12345678|30001000000400002495||", timbre.CadenaOriginalTimbreFiscalDigital);

            // With TagSAT the QR holds the verification URL. Its tt part is the Total 1000.00
            // written as 1000, without the decimals.
            SDK3.eFact.GenerarQC(cargado, Path.Combine(dir, "n7.BMP"), SDK3.FormatoQR.TagSAT);
            Assert.Equal("https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx?&id=6F6E4A1B-2C3D-4E5F-8A9B-0C1D2E3F4A5B&re=EKU9003173C9&rr=XOJI740919U48&tt=1000&fe=12345678",
                Cfdi40Tests.Qr(Path.Combine(dir, "n7.BMP")));
            // The 4.0 loader must refuse this 3.3 file. Assert.Throws<Exception> accepts only
            // System.Exception itself, so a subclass thrown here would fail the test.
            Assert.Throws<Exception>(() => SDK4.CFDI.Comprobante.CargarArchivo(Path.Combine(dir, "n7.xml")));
            Directory.Delete(dir, true);
        }

        [Fact]
        public void UnaFactura33SoloConIvaSeCargaYSeGuardaSinRetenciones()
        {
            // One concept of 100.00 at 16% IVA, so 100.00 × 0.16 = 16.00. That amount is set by
            // hand on the concept transfer, on the receipt transfer and as
            // TotalImpuestosTrasladados, giving a Total of 116.00.
            var c = new Comprobante { Serie = "A", Folio = "3", Fecha = new DateTime(2021, 5, 14, 9, 0, 0), FormaPago = "01", SubTotal = 100.00m, Moneda = "MXN", Total = 116.00m, TipoDeComprobante = "I", MetodoPago = "PUE", LugarExpedicion = "64000" };
            c.Emisor = new ComprobanteEmisor { Rfc = "EKU9003173C9", Nombre = "ESCUELA KEMPER URGATE", RegimenFiscal = "601" };
            c.Receptor = new ComprobanteReceptor { Rfc = "XAXX010101000", UsoCFDI = "G03" };
            c.Conceptos.Add(new ComprobanteConcepto { ClaveProdServ = "31161500", Cantidad = 1, ClaveUnidad = "H87", Descripcion = "Tornillo", ValorUnitario = 100.00m, Importe = 100.00m,
                Impuestos = new ComprobanteConceptoImpuestos { Traslados = new List<ComprobanteConceptoImpuestosTraslado> { new ComprobanteConceptoImpuestosTraslado { Base = 100.00m, Impuesto = "002", TipoFactor = "Tasa", TasaOCuota = "0.160000", Importe = 16.00m, ImporteSpecified = true } } } });
            c.Impuestos.Traslados = new List<ComprobanteImpuestosTraslado> { new ComprobanteImpuestosTraslado { Impuesto = "002", TipoFactor = "Tasa", TasaOCuota = "0.160000", Importe = 16.00m } };
            c.Impuestos.TotalImpuestosTrasladados = 16.00m;
            c.Impuestos.TotalImpuestosTrasladadosSpecified = true;
            string archivo = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
            c.GuardarArchivo(archivo, false);

            var cargado = Comprobante.CargarArchivo(archivo);
            // The loaded copy is saved over the same file, so the asserts read what a
            // load-then-save pass writes, not the first save.
            cargado.GuardarArchivo(archivo, false);
            string xml = File.ReadAllText(archivo);
            File.Delete(archivo);
            Assert.DoesNotContain("Retenciones", xml);
            // Exactly two Traslado elements are expected: one under the concept and one in the
            // receipt-level Impuestos.
            Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(xml, "<cfdi:Traslado ").Count);
            // The chain from the receipt built in memory must equal the one from the reloaded
            // copy. This means no field that enters the chain is lost or changed by saving and
            // loading.
            Assert.Equal(c.CadenaOriginal, cargado.CadenaOriginal);
        }

        [Fact]
        public void UnCfdi32SeCargaConElApiAnterior()
        {
            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(dir);
            // A 3.2 receipt written by hand with the lowercase attribute names of that version
            // (rfc, formaDePago, valorUnitario) and a 1.0 stamp.
            File.WriteAllText(Path.Combine(dir, "a1.xml"), "<cfdi:Comprobante xmlns:cfdi=\"http://www.sat.gob.mx/cfd/3\" version=\"3.2\" serie=\"A\" folio=\"1\" fecha=\"2016-02-01T10:00:00\" formaDePago=\"PAGO EN UNA SOLA EXHIBICION\" subTotal=\"100.00\" total=\"116.00\" tipoDeComprobante=\"ingreso\" metodoDePago=\"01\" LugarExpedicion=\"MONTERREY\">"
                + "<cfdi:Emisor rfc=\"EKU9003173C9\" nombre=\"ESCUELA KEMPER URGATE\"><cfdi:RegimenFiscal Regimen=\"601\"/></cfdi:Emisor><cfdi:Receptor rfc=\"XAXX010101000\"/>"
                + "<cfdi:Conceptos><cfdi:Concepto cantidad=\"1\" unidad=\"PZA\" descripcion=\"Tornillo\" valorUnitario=\"100.00\" importe=\"100.00\"/></cfdi:Conceptos>"
                + "<cfdi:Impuestos totalImpuestosTrasladados=\"16.00\"><cfdi:Traslados><cfdi:Traslado impuesto=\"IVA\" tasa=\"16.00\" importe=\"16.00\"/></cfdi:Traslados></cfdi:Impuestos>"
                + "<cfdi:Complemento><tfd:TimbreFiscalDigital xmlns:tfd=\"http://www.sat.gob.mx/TimbreFiscalDigital\" version=\"1.0\" UUID=\"AD662D33-6934-459C-A128-BDF0393E0F44\" FechaTimbrado=\"2016-02-01T10:01:00\" selloCFD=\"abc\" noCertificadoSAT=\"20001000000100005761\" selloSAT=\"def\"/></cfdi:Complemento></cfdi:Comprobante>");

            // The older API keeps the 3.2 names as they stand in the XML, as c.Emisor.rfc shows.
            var c = SDK.CFDI.Comprobante.CargarArchivo(Path.Combine(dir, "a1.xml"));
            Assert.Equal("EKU9003173C9", c.Emisor.rfc);
            // The expected chain ends with the transfer's impuesto, tasa and importe
            // (IVA|16.00|16.00), followed by totalImpuestosTrasladados 16.00.
            Assert.Equal("||3.2|2016-02-01T10:00:00|ingreso|PAGO EN UNA SOLA EXHIBICION|100.00|116.00|01|MONTERREY|EKU9003173C9|ESCUELA KEMPER URGATE|601|XAXX010101000|1|PZA|Tornillo|100.00|100.00|IVA|16.00|16.00|16.00||", c.CadenaOriginal);
            // Unlike the 1.1 chain in the 3.3 test, this 1.0 stamp chain has no RfcProvCertif, and
            // selloSAT "def" is not part of it.
            Assert.Equal("||1.0|AD662D33-6934-459C-A128-BDF0393E0F44|2016-02-01T10:01:00|abc|20001000000100005761||", SDK.CFDI.TimbreFiscalDigital.Deserialize(c).CadenaOriginalTimbreFiscalDigital);
            c.GuardarArchivo(Path.Combine(dir, "a1b.xml"), true);
            Assert.DoesNotContain("Retenciones", File.ReadAllText(Path.Combine(dir, "a1b.xml")));
            Assert.Equal(c.CadenaOriginal, SDK.CFDI.Comprobante.CargarArchivo(Path.Combine(dir, "a1b.xml")).CadenaOriginal);
            // The BMP format carries a query string instead of the verification URL. In it, tt is
            // the total 116.00 padded to ten integer digits and six decimals (0000000116.000000),
            // and id comes last.
            SDK.eFact.GenerarQC(c, Path.Combine(dir, "a1.BMP"), SDK.FormatoQR.BMP);
            Assert.Equal("?re=EKU9003173C9&rr=XAXX010101000&tt=0000000116.000000&id=AD662D33-6934-459C-A128-BDF0393E0F44", Cfdi40Tests.Qr(Path.Combine(dir, "a1.BMP")));
            Directory.Delete(dir, true);
        }
    }
}

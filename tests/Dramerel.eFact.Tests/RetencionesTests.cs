/*
 * Serializes the Premios retention complement and parses the result back. It then checks the
 * namespace, the prefixed root name and the attribute text, including the fallback for an unknown
 * state code.
 */
using System.Xml;
using Dramerel.eFact.SDK.Retenciones;
using Xunit;

namespace Dramerel.eFact.Tests
{
    public class RetencionesTests
    {
        [Fact]
        public void ElComplementoPremiosSeSerializaEnSuEspacioDeNombres()
        {
            var premios = new Premios { MontTotPago = 1000.00m, MontTotPagoGrav = 800.00m, MontTotPagoExent = 200.00m };
            premios.SetEntidadFederativa("03");
            var doc = new XmlDocument();
            doc.LoadXml(premios.Serialize());

            Assert.Equal("http://www.sat.gob.mx/esquemas/retencionpago/1/premios", doc.DocumentElement.NamespaceURI);
            Assert.Equal("premios:Premios", doc.DocumentElement.Name);
            Assert.Equal("03", doc.DocumentElement.GetAttribute("EntidadFederativa"));
            // 800.00m is written as 800.00, keeping two decimals.
            Assert.Equal("800.00", doc.DocumentElement.GetAttribute("MontTotPagoGrav"));

            premios.SetEntidadFederativa("99");   // una clave desconocida queda en 19 (Nuevo León)
            Assert.Contains("EntidadFederativa=\"19\"", premios.Serialize());
        }
    }
}

/*
 * Declares the catalog enums and payee nodes of the Retenciones complements, each tied to its
 * schema namespace through XmlType so XmlSerializer writes the right values. XmlEnum attributes
 * map member names to the exact text the schema expects. XmlHelper turns any such object into
 * indented UTF-8 text, using a serializer and namespace set supplied by the caller.
 */
namespace Dramerel.eFact.SDK.Retenciones
{
    using System.Xml.Serialization;

    // Catálogos y nodos de los complementos de Retenciones e información de pagos 1.0, como los genera xsd.exe.

    [XmlType(Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/catalogos")]
    public enum C_EntidadesFederativas {
        /// <summary>
        /// Each member writes its two-digit code, so Item07 becomes "07". Item01 has underlying
        /// value 0, so an unset field of this type serializes as "01".
        /// </summary>
        [XmlEnum("01")] Item01, [XmlEnum("02")] Item02, [XmlEnum("03")] Item03, [XmlEnum("04")] Item04, [XmlEnum("05")] Item05, [XmlEnum("06")] Item06,
        [XmlEnum("07")] Item07, [XmlEnum("08")] Item08, [XmlEnum("09")] Item09, [XmlEnum("10")] Item10, [XmlEnum("11")] Item11, [XmlEnum("12")] Item12,
        [XmlEnum("13")] Item13, [XmlEnum("14")] Item14, [XmlEnum("15")] Item15, [XmlEnum("16")] Item16, [XmlEnum("17")] Item17, [XmlEnum("18")] Item18,
        [XmlEnum("19")] Item19, [XmlEnum("20")] Item20, [XmlEnum("21")] Item21, [XmlEnum("22")] Item22, [XmlEnum("23")] Item23, [XmlEnum("24")] Item24,
        [XmlEnum("25")] Item25, [XmlEnum("26")] Item26, [XmlEnum("27")] Item27, [XmlEnum("28")] Item28, [XmlEnum("29")] Item29, [XmlEnum("30")] Item30,
        [XmlEnum("31")] Item31, [XmlEnum("32")] Item32
    }

    [XmlType(Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/catalogos")]
    public enum C_TipoDividendoOUtilidadDistribuida {
        /// <summary>
        /// Follows the same scheme: ItemNN is written as the text "NN", and the default value is
        /// Item01.
        /// </summary>
        [XmlEnum("01")] Item01, [XmlEnum("02")] Item02, [XmlEnum("03")] Item03, [XmlEnum("04")] Item04, [XmlEnum("05")] Item05, [XmlEnum("06")] Item06
    }

    /// <summary>
    /// XmlEnum supplies the spaced text, so SociedadNacional is written as "Sociedad Nacional".
    /// </summary>
    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/dividendos")]
    public enum DividendosDividOUtilTipoSocDistrDiv { [XmlEnum("Sociedad Nacional")] SociedadNacional, [XmlEnum("Sociedad Extranjera")] SociedadExtranjera }

    /// <summary>
    /// These members have no XmlEnum, so the serializer writes their names, "SI" or "NO",
    /// unchanged.
    /// </summary>
    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/intereseshipotecarios")]
    public enum IntereseshipotecariosCreditoDeInstFinanc { SI, NO }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros")]
    public enum PagosaextranjerosEsBenefEfectDelCobro { SI, NO }

    /// <summary>
    /// The three planesderetiro enums share a namespace, and each writes its member name as is.
    /// </summary>
    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro")]
    public enum PlanesderetiroSistemaFinanc { SI, NO }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro")]
    public enum PlanesderetiroHuboRetirosAnioInmAntPer { SI, NO }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro")]
    public enum PlanesderetiroHuboRetirosAnioInmAnt { SI, NO }

    /// <summary>
    /// Maps to the spaced values "Pago definitivo" and "Pago provisional".
    /// </summary>
    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1")]
    public enum RetencionesTotalesImpRetenidosTipoPagoRet { [XmlEnum("Pago definitivo")] Pagodefinitivo, [XmlEnum("Pago provisional")] Pagoprovisional }

    /// <summary>
    /// Follows the same two-digit scheme: Item02 is written as "02".
    /// </summary>
    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1")]
    public enum RetencionesTotalesImpRetenidosImpuesto { [XmlEnum("01")] Item01, [XmlEnum("02")] Item02, [XmlEnum("03")] Item03 }

    /// <summary>
    /// Every property is a string attribute, and a null one is left out of the XML.
    /// </summary>
    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros")]
    public class PagosaextranjerosNoBeneficiario {
        [XmlAttribute] public string PaisDeResidParaEfecFisc { get; set; }
        [XmlAttribute] public string ConceptoPago { get; set; }
        [XmlAttribute] public string DescripcionConcepto { get; set; }
    }

    /// <summary>
    /// RFC, CURP and the other fields are written only when they are not null.
    /// </summary>
    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros")]
    public class PagosaextranjerosBeneficiario {
        [XmlAttribute] public string RFC { get; set; }
        [XmlAttribute] public string CURP { get; set; }
        [XmlAttribute] public string NomDenRazSocB { get; set; }
        [XmlAttribute] public string ConceptoPago { get; set; }
        [XmlAttribute] public string DescripcionConcepto { get; set; }
    }

    /// <summary>Serializa los complementos de Retenciones a texto XML (UTF-8, con sangría).</summary>
    public class XmlHelper {
        /// <summary>
        /// Writes into a memory stream and decodes it, so the string keeps the writer's XML
        /// declaration naming utf-8.
        /// </summary>
        public string serialize(object objeto, XmlSerializer serializer, XmlSerializerNamespaces namespaces) {
            using (System.IO.MemoryStream ms = new System.IO.MemoryStream()) {
                // UTF8Encoding(false) emits no byte order mark, so the decoded string needs no
                // trimming.
                System.Xml.XmlWriterSettings settings = new System.Xml.XmlWriterSettings { Encoding = new System.Text.UTF8Encoding(false), Indent = true };
                using (System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(ms, settings))
                    serializer.Serialize(writer, objeto, namespaces);
                // The writer has already been disposed and flushed by this point, so ms holds the
                // complete document.
                return System.Text.Encoding.UTF8.GetString(ms.ToArray());
            }
        }
    }
}

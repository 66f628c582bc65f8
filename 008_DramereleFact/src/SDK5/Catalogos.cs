/*
 * Declares catalog enums whose XML text comes from XmlEnum where a member has one and from the
 * member name otherwise. Codes that start with a digit cannot be C# identifiers, so they become
 * ItemNNN members with the real code in XmlEnum. Each enum holds only the codes listed, and
 * XmlSerializer rejects any other text when reading.
 */
namespace Dramerel.eFact.SDK5
{
    using System.Xml.Serialization;

    // Catálogos del SAT (catCFDI.xsd, CFDI 4.0), como los genera xsd.exe, con las claves que usan los
    // comprobantes y páginas del proyecto.

    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_Impuesto { [XmlEnum("001")] Item001, [XmlEnum("002")] Item002, [XmlEnum("003")] Item003 }

    /// <summary>
    /// Without XmlEnum the text is the member name exactly, for example Tasa. A field of this type
    /// that is never set holds Tasa.
    /// </summary>
    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_TipoFactor { Tasa, Cuota, Exento }

    /// <summary>
    /// Item601 is written as "601". The integer value of the member is its position, not the code:
    /// Item601 is 0.
    /// </summary>
    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_RegimenFiscal { [XmlEnum("601")] Item601, [XmlEnum("605")] Item605, [XmlEnum("612")] Item612, [XmlEnum("616")] Item616, [XmlEnum("626")] Item626 }

    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_ClaveProdServ { [XmlEnum("01010101")] Item01010101, [XmlEnum("84111505")] Item84111505, [XmlEnum("84111506")] Item84111506 }

    /// <summary>
    /// Written as the member name, for example CP01.
    /// </summary>
    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_UsoCFDI { G01, G02, G03, S01, CP01, CN01, P01 }

    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_Pais { MEX, USA }

    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_ObjetoImp { [XmlEnum("01")] Item01, [XmlEnum("02")] Item02, [XmlEnum("03")] Item03 }

    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_ClaveUnidad { ACT, H87, E48 }

    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_TipoRelacion { [XmlEnum("01")] Item01, [XmlEnum("04")] Item04, [XmlEnum("07")] Item07 }

    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_TipoDeComprobante { I, E, T, N, P }

    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_Periodicidad { [XmlEnum("01")] Item01, [XmlEnum("02")] Item02, [XmlEnum("03")] Item03, [XmlEnum("04")] Item04, [XmlEnum("05")] Item05 }

    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_Moneda { MXN, USD, XXX }

    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_MetodoPago { PUE, PPD }

    /// <summary>
    /// The members run from 01 to 18 in order, so casting to int gives one less than the code:
    /// Item12 is 11.
    /// </summary>
    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_Meses {
        [XmlEnum("01")] Item01, [XmlEnum("02")] Item02, [XmlEnum("03")] Item03, [XmlEnum("04")] Item04, [XmlEnum("05")] Item05, [XmlEnum("06")] Item06,
        [XmlEnum("07")] Item07, [XmlEnum("08")] Item08, [XmlEnum("09")] Item09, [XmlEnum("10")] Item10, [XmlEnum("11")] Item11, [XmlEnum("12")] Item12,
        [XmlEnum("13")] Item13, [XmlEnum("14")] Item14, [XmlEnum("15")] Item15, [XmlEnum("16")] Item16, [XmlEnum("17")] Item17, [XmlEnum("18")] Item18
    }

    /// <summary>
    /// The codes are not contiguous, so the integer value does not follow the code: Item28 is 4 and
    /// Item99 is 5. Only XmlEnum gives the written text.
    /// </summary>
    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_FormaPago { [XmlEnum("01")] Item01, [XmlEnum("02")] Item02, [XmlEnum("03")] Item03, [XmlEnum("04")] Item04, [XmlEnum("28")] Item28, [XmlEnum("99")] Item99 }

    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_Exportacion { [XmlEnum("01")] Item01, [XmlEnum("02")] Item02 }

    /// <summary>
    /// Item20000 is the default value, so a LugarExpedicion left unset is written as "20000".
    /// </summary>
    [XmlType(Namespace="http://www.sat.gob.mx/sitio_internet/cfd/catalogos")]
    public enum c_CodigoPostal { [XmlEnum("20000")] Item20000, [XmlEnum("64000")] Item64000 }
}

/*
 * Declares the nested node classes of a comprobante in the form that XmlSerializer maps to XML.
 * Lists marked XmlElement become repeated sibling elements, while lists marked XmlArrayItem get a
 * wrapper element. Scalar data becomes attributes. An optional value-type attribute is paired with
 * an XmlIgnore flag named after it plus Specified, which decides whether it is written. Most flags
 * must be set by the caller; ComprobanteImpuestosTraslado sets its flags in its own setters.
 * Complemento, Addenda and ComplementoConcepto hold raw XmlElement lists, and
 * TimbreFiscalDigital.Deserialize searches the Complemento list.
 */
namespace Dramerel.eFact.SDK4.CFDI {
    using System.Collections.Generic;
    using System.Xml;
    using System.Xml.Serialization;

    // Nodos del Comprobante CFDI 4.0 (http://www.sat.gob.mx/cfd/4), al estilo de las clases que genera xsd.exe.
    // Las claves de catálogo del SAT son cadenas; los importes, decimales.

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteCfdiRelacionados {
        /// <summary>
        /// Each item is written as a sibling CfdiRelacionado element with no wrapper. A null list
        /// writes nothing.
        /// </summary>
        [XmlElement("CfdiRelacionado")]
        public List<ComprobanteCfdiRelacionadosCfdiRelacionado> CfdiRelacionado { get; set; }
        [XmlAttribute] public string TipoRelacion { get; set; }
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteCfdiRelacionadosCfdiRelacionado {
        [XmlAttribute] public string UUID { get; set; }
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteEmisor {
        [XmlAttribute] public string Rfc { get; set; }
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string RegimenFiscal { get; set; }
        /// <summary>
        /// A null string attribute is omitted, so optional attributes such as FacAtrAdquirente
        /// disappear when left unset.
        /// </summary>
        [XmlAttribute] public string FacAtrAdquirente { get; set; }
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteReceptor {
        [XmlAttribute] public string Rfc { get; set; }
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string DomicilioFiscalReceptor { get; set; }
        [XmlAttribute] public string ResidenciaFiscal { get; set; }
        [XmlAttribute] public string NumRegIdTrib { get; set; }
        [XmlAttribute] public string RegimenFiscalReceptor { get; set; }
        [XmlAttribute] public string UsoCFDI { get; set; }
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteConcepto {
        public ComprobanteConceptoImpuestos Impuestos { get; set; }
        [XmlElement("CuentaPredial")]
        public List<ComprobanteConceptoCuentaPredial> CuentaPredial { get; set; }
        public ComprobanteConceptoComplementoConcepto ComplementoConcepto { get; set; }
        [XmlAttribute] public string ClaveProdServ { get; set; }
        [XmlAttribute] public string NoIdentificacion { get; set; }
        /// <summary>
        /// A decimal attribute without a Specified flag is always written, zero included. The value
        /// keeps the scale it was given, so 1.50m is written as "1.50" and 1.5m as "1.5".
        /// </summary>
        [XmlAttribute] public decimal Cantidad { get; set; }
        [XmlAttribute] public string ClaveUnidad { get; set; }
        [XmlAttribute] public string Unidad { get; set; }
        [XmlAttribute] public string Descripcion { get; set; }
        [XmlAttribute] public decimal ValorUnitario { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
        [XmlAttribute] public decimal Descuento { get; set; }
        /// <summary>
        /// Descuento is written only while this is true, and assigning Descuento does not set it.
        /// </summary>
        [XmlIgnore] public bool DescuentoSpecified { get; set; }
        [XmlAttribute] public string ObjetoImp { get; set; }
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteConceptoImpuestos {
        /// <summary>
        /// With no XmlArray name, the wrapper takes the property name: Traslados holds Traslado
        /// items. A null list omits the wrapper, while an empty list writes an empty Traslados
        /// element.
        /// </summary>
        [XmlArrayItem("Traslado", IsNullable=false)]
        public List<ComprobanteConceptoImpuestosTraslado> Traslados { get; set; }
        [XmlArrayItem("Retencion", IsNullable=false)]
        public List<ComprobanteConceptoImpuestosRetencion> Retenciones { get; set; }
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteConceptoImpuestosTraslado {
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public string TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
        /// <summary>
        /// This starts false, so Importe is omitted until the caller sets it. The Importe of a
        /// Retencion has no flag and is always written.
        /// </summary>
        [XmlIgnore] public bool ImporteSpecified { get; set; }
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteConceptoImpuestosRetencion {
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public string TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteConceptoCuentaPredial {
        [XmlAttribute] public string Numero { get; set; }
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteConceptoComplementoConcepto {
        /// <summary>
        /// On deserialization this captures every child element that no member claims, and on
        /// serialization it writes them back unchanged. The list starts empty rather than null.
        /// </summary>
        [XmlAnyElement]
        public List<XmlElement> Any { get; set; } = new List<XmlElement>();
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteImpuestos {
        /// <summary>
        /// Both lists start empty, so serializing without adding items still writes empty
        /// Retenciones and Traslados wrappers unless the caller sets the lists to null.
        /// </summary>
        [XmlArrayItem("Retencion", IsNullable=false)]
        public List<ComprobanteImpuestosRetencion> Retenciones { get; set; } = new List<ComprobanteImpuestosRetencion>();
        [XmlArrayItem("Traslado", IsNullable=false)]
        public List<ComprobanteImpuestosTraslado> Traslados { get; set; } = new List<ComprobanteImpuestosTraslado>();
        [XmlAttribute] public decimal TotalImpuestosRetenidos { get; set; }
        /// <summary>
        /// Both totals stay out of the XML until their flags are set, even when they hold nonzero
        /// values.
        /// </summary>
        [XmlIgnore] public bool TotalImpuestosRetenidosSpecified { get; set; }
        [XmlAttribute] public decimal TotalImpuestosTrasladados { get; set; }
        [XmlIgnore] public bool TotalImpuestosTrasladadosSpecified { get; set; }
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteImpuestosRetencion {
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteImpuestosTraslado {
        /// <summary>
        /// Backing fields let the setters below update the Specified flags as a side effect.
        /// </summary>
        private string tasaOCuota;
        private decimal importe;
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        // La tasa y el importe asignados se escriben; un tipo Exento no los asigna.
        [XmlAttribute] public string TasaOCuota { get { return tasaOCuota; } set { tasaOCuota = value; TasaOCuotaSpecified = value != null; } }
        /// <summary>
        /// The TasaOCuota setter keeps this flag in step: null clears it and any string sets it.
        /// Setting the flag directly afterwards overrides that.
        /// </summary>
        [XmlIgnore] public bool TasaOCuotaSpecified { get; set; }
        /// <summary>
        /// Any assignment, even 0, sets ImporteSpecified, so Importe="0" is written once assigned.
        /// Only a value that is never assigned is left out.
        /// </summary>
        [XmlAttribute] public decimal Importe { get { return importe; } set { importe = value; ImporteSpecified = true; } }
        [XmlIgnore] public bool ImporteSpecified { get; set; }
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteComplemento {
        /// <summary>
        /// TimbreFiscalDigital.Deserialize scans this list for the stamp element by local name and
        /// namespace.
        /// </summary>
        [XmlAnyElement]
        public List<XmlElement> Any { get; set; } = new List<XmlElement>();
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/4")]
    public class ComprobanteAddenda {
        [XmlAnyElement]
        public List<XmlElement> Any { get; set; } = new List<XmlElement>();
    }

    /// <summary>Addenda Buzón Fiscal: datos adicionales del documento.</summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.buzonfiscal.com/ns/addenda/bf/2")]
    public class AddendaBuzonFiscalType {
    }

    /// <summary>Dato adicional (atributo/valor) de la addenda Buzón Fiscal.</summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.buzonfiscal.com/ns/addenda/bf/2")]
    public class ExtraType {
        [XmlAttribute] public string atributo { get; set; }
        [XmlAttribute] public string valor { get; set; }
    }
}

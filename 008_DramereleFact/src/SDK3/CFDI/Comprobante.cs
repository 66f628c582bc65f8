/*
 * Maps a CFDI 3.3 invoice to XML through XmlSerializer, including related documents, per-concept
 * taxes and the TimbreFiscalDigital stamp. Serialize prepares the namespaces, drops an empty
 * Impuestos for types T, P and N, and writes UTF-8 text. It can also append the original string
 * that CadenaOriginal obtains from eFact.GenerarCadenaOriginal. Deserialize reverses the process
 * and nulls empty tax lists, so a reloaded invoice serializes with the same shape; CargarArchivo
 * checks the version before calling it. AgregarComplementoTimbre stores a stamp as a raw
 * Complemento node, and TimbreFiscalDigital.Deserialize reads it back.
 */
namespace Dramerel.eFact.SDK3.CFDI {
    using System.Collections.Generic;
    using System.Xml;
    using System.Xml.Serialization;

    /// <summary>
    /// Comprobante Fiscal Digital por Internet 3.3 (http://www.sat.gob.mx/cfd/3), al estilo de las clases que genera xsd.exe.
    /// Las claves de catálogo del SAT son cadenas; los importes, decimales.
    /// </summary>
    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    [XmlRoot(Namespace="http://www.sat.gob.mx/cfd/3", IsNullable=false)]
    public class Comprobante {
        /// <summary>
        /// Built on first use by the Serializer property and shared by Serialize and Deserialize.
        /// </summary>
        private static XmlSerializer _Serializer;
        /// <summary>
        /// Backing field for Fecha. The setter guarantees it holds whole seconds.
        /// </summary>
        private System.DateTime fechaField;

        /// <summary>
        /// Written as xsi:schemaLocation. A loaded file that carries the attribute replaces this
        /// default.
        /// </summary>
        [XmlAttribute(AttributeName="schemaLocation", Namespace="http://www.w3.org/2001/XMLSchema-instance")]
        public string xsiSchemaLocation = "http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv33.xsd";

        /// <summary>
        /// Starts at version 3.3 with empty Emisor, Receptor, Conceptos and Impuestos.
        /// CfdiRelacionados, Complemento and Addenda stay null and are not written.
        /// </summary>
        public Comprobante() {
            this.Version = "3.3";
            this.Emisor = new ComprobanteEmisor();
            this.Receptor = new ComprobanteReceptor();
            this.Conceptos = new List<ComprobanteConcepto>();
            this.Impuestos = new ComprobanteImpuestos();
        }

        public ComprobanteCfdiRelacionados CfdiRelacionados { get; set; }
        public ComprobanteEmisor Emisor { get; set; }
        public ComprobanteReceptor Receptor { get; set; }
        [XmlArrayItem("Concepto", IsNullable=false)]
        public List<ComprobanteConcepto> Conceptos { get; set; }
        public ComprobanteImpuestos Impuestos { get; set; }
        public ComprobanteComplemento Complemento { get; set; }
        public ComprobanteAddenda Addenda { get; set; }
        [XmlAttribute] public string Version { get; set; }
        [XmlAttribute] public string Serie { get; set; }
        [XmlAttribute] public string Folio { get; set; }
        [XmlAttribute] public System.DateTime Fecha {
            get { return this.fechaField; }
            // Rebuilds the value from its parts, which drops milliseconds and sets Kind to
            // Unspecified. For example, 10:15:30.987 becomes 10:15:30. The serializer also goes
            // through this setter, so loaded values are truncated as well.
            set { this.fechaField = new System.DateTime(value.Year, value.Month, value.Day, value.Hour, value.Minute, value.Second); }
        }
        [XmlAttribute] public string Sello { get; set; }
        [XmlAttribute] public string FormaPago { get; set; }
        [XmlAttribute] public string NoCertificado { get; set; }
        [XmlAttribute] public string Certificado { get; set; }
        [XmlAttribute] public string CondicionesDePago { get; set; }
        [XmlAttribute] public decimal SubTotal { get; set; }
        /// <summary>
        /// Descuento is written only when DescuentoSpecified is true.
        /// </summary>
        [XmlAttribute] public decimal Descuento { get; set; }
        [XmlIgnore] public bool DescuentoSpecified { get; set; }
        [XmlAttribute] public string Moneda { get; set; }
        /// <summary>
        /// A decimal with its own flag: TipoCambio = 19.5m alone is not written until
        /// TipoCambioSpecified is also set.
        /// </summary>
        [XmlAttribute] public decimal TipoCambio { get; set; }
        [XmlIgnore] public bool TipoCambioSpecified { get; set; }
        /// <summary>
        /// Total and SubTotal have no flag, so they are always written, even when they are 0.
        /// </summary>
        [XmlAttribute] public decimal Total { get; set; }
        [XmlAttribute] public string TipoDeComprobante { get; set; }
        [XmlAttribute] public string MetodoPago { get; set; }
        [XmlAttribute] public string LugarExpedicion { get; set; }
        [XmlAttribute] public string Confirmacion { get; set; }

        /// <summary>Cadena original del comprobante.</summary>
        [XmlIgnore]
        public string CadenaOriginal {
            get {
                // Any exception from building the original string is swallowed and returned as an
                // empty string. Serialize(true) therefore still succeeds and appends a comment
                // with nothing after the label.
                try { return eFact.GenerarCadenaOriginal(this); }
                catch { return string.Empty; }
            }
        }

        public virtual Comprobante Clone() {
            // MemberwiseClone makes a shallow copy. The clone shares Emisor, Receptor, the
            // Conceptos list, Impuestos and Complemento with this object, so a change to any of
            // them through one copy shows in both. Only direct values such as Folio or Total are
            // independent.
            return (Comprobante)this.MemberwiseClone();
        }

        /// <summary>Agrega un complemento TimbreFiscalDigital al CFDI.</summary>
        public void AgregarComplementoTimbre(TimbreFiscalDigital timbre) {
            // Creates the Complemento only when it is missing, so other complement nodes already
            // present are kept.
            if (this.Complemento == null) this.Complemento = new ComprobanteComplemento();
            XmlDocument documento = new XmlDocument();
            // Runs the TimbreFiscalDigital.Serialize override below to get tfd-prefixed text,
            // which is parsed into its own XmlDocument so it can be stored as an element.
            documento.LoadXml(timbre.Serialize());
            // Each call appends a node. Calling twice leaves two stamp nodes, and
            // TimbreFiscalDigital.Deserialize returns the first.
            this.Complemento.Any.Add(documento.DocumentElement);
        }

        private static XmlSerializer Serializer {
            get {
                if (_Serializer == null) _Serializer = new XmlSerializer(typeof(Comprobante));
                return _Serializer;
            }
        }

        public virtual string Serialize() {
            // The parameterless overload includes the original-string comment.
            return this.Serialize(true);
        }

        /// <summary>
        /// Serializa el comprobante; con includeOriginalString agrega al final un comentario con la cadena original.
        /// </summary>
        public virtual string Serialize(bool includeOriginalString) {
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            ns.Add("cfdi", "http://www.sat.gob.mx/cfd/3");
            ns.Add("xsi", "http://www.w3.org/2001/XMLSchema-instance");
            if (this.Complemento != null) {
                // When a nomina12 Nomina node is present, the nomina12 prefix is declared on the
                // root element along with cfdi and xsi.
                foreach (XmlElement nodo in this.Complemento.Any)
                    if (nodo.LocalName == "Nomina" && nodo.NamespaceURI == "http://www.sat.gob.mx/nomina12") ns.Add("nomina12", nodo.NamespaceURI);
            }
            if (this.Impuestos != null && (this.Impuestos.Retenciones == null || this.Impuestos.Retenciones.Count == 0) && (this.Impuestos.Traslados == null || this.Impuestos.Traslados.Count == 0)
                && (this.TipoDeComprobante == "T" || this.TipoDeComprobante == "P" || this.TipoDeComprobante == "N"))
                this.Impuestos = null;

            using (System.IO.MemoryStream ms = new System.IO.MemoryStream()) {
                XmlWriterSettings settings = new XmlWriterSettings { Encoding = System.Text.Encoding.UTF8, Indent = true, NewLineHandling = NewLineHandling.Entitize };
                // The writer is disposed before the stream is read, so all of its output is
                // flushed into ms.
                using (XmlWriter writer = XmlWriter.Create(ms, settings))
                    Serializer.Serialize(writer, this, ns);
                // Removes the leading U+FEFF that the UTF-8 byte order mark becomes after
                // decoding.
                string xml = System.Text.Encoding.UTF8.GetString(ms.ToArray()).TrimStart('\uFEFF');
                return includeOriginalString ? xml + string.Format("\n<!-- Cadena Original {0} -->\n", this.CadenaOriginal) : xml;
            }
        }

        public static Comprobante Deserialize(string xml) {
            using (System.IO.StringReader reader = new System.IO.StringReader(xml)) {
                Comprobante comprobante = (Comprobante)Serializer.Deserialize(XmlReader.Create(reader));
                // Tax lists that come back empty become null, and a concept Impuestos with neither
                // list left is dropped. A concept without taxes then serializes again with no
                // empty Impuestos child.
                foreach (ComprobanteConcepto concepto in comprobante.Conceptos) {
                    if (concepto.Impuestos == null) continue;
                    concepto.Impuestos.Traslados = NuloSiVacia(concepto.Impuestos.Traslados);
                    concepto.Impuestos.Retenciones = NuloSiVacia(concepto.Impuestos.Retenciones);
                    if (concepto.Impuestos.Traslados == null && concepto.Impuestos.Retenciones == null) concepto.Impuestos = null;
                }
                if (comprobante.Impuestos != null) {
                    // A plain text search: the Specified flag is set when that attribute name
                    // occurs anywhere in the input. A total present in the file is then written
                    // again on save.
                    if (xml.Contains("TotalImpuestosTrasladados")) comprobante.Impuestos.TotalImpuestosTrasladadosSpecified = true;
                    if (xml.Contains("TotalImpuestosRetenidos")) comprobante.Impuestos.TotalImpuestosRetenidosSpecified = true;
                    // Only the lists are nulled here. The comprobante-level Impuestos object
                    // stays, and Serialize decides whether to drop it.
                    comprobante.Impuestos.Retenciones = NuloSiVacia(comprobante.Impuestos.Retenciones);
                    comprobante.Impuestos.Traslados = NuloSiVacia(comprobante.Impuestos.Traslados);
                }
                return comprobante;
            }
        }

        /// <summary>El serializador deja vacías las listas cuyo nodo no viene; vacías se escribirían como nodos sin hijos.</summary>
        internal static List<T> NuloSiVacia<T>(List<T> lista) {
            // Null and empty both give null. A list with at least one item is returned as the same
            // instance.
            return lista == null || lista.Count == 0 ? null : lista;
        }

        /// <summary>Guarda el comprobante en un archivo (UTF-8).</summary>
        public virtual void GuardarArchivo(string fileName, bool includeOriginalString = true) {
            // WriteAllText with Encoding.UTF8 puts a byte order mark at the start of the file and
            // adds a trailing newline.
            System.IO.File.WriteAllText(fileName, this.Serialize(includeOriginalString) + System.Environment.NewLine, System.Text.Encoding.UTF8);
        }

        /// <summary>Carga un comprobante CFDI 3.3 desde un archivo.</summary>
        public static Comprobante CargarArchivo(string fileName) {
            string xml = System.IO.File.ReadAllText(fileName, System.Text.Encoding.UTF8);
            XmlDocument documento = new XmlDocument();
            // With no resolver, external DTDs or entities are not fetched while the version is
            // checked.
            documento.XmlResolver = null;
            documento.LoadXml(xml);
            // Reads the capitalized Version attribute. A 3.2 file carries lowercase version
            // instead, so it is rejected here with a message naming the 3.2 loader.
            if (documento.DocumentElement.GetAttribute("Version") != "3.3")
                throw new System.Exception("La version de archivo a cargar es diferente a la esperada: CFDI 3.3; Para version CFDI 3.2 favor de usar el componente [Dramerel.eFact.SDK.CFDI.Comprobante.CargarArchivo].");
            // The text is parsed again by Deserialize; the XmlDocument above serves only the
            // check.
            return Deserialize(xml);
        }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteCfdiRelacionados {
        /// <summary>
        /// XmlElement writes each UUID entry as a direct cfdi:CfdiRelacionado child, with no
        /// wrapping element.
        /// </summary>
        [XmlElement("CfdiRelacionado")]
        public List<ComprobanteCfdiRelacionadosCfdiRelacionado> CfdiRelacionado { get; set; }
        [XmlAttribute] public string TipoRelacion { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteCfdiRelacionadosCfdiRelacionado {
        [XmlAttribute] public string UUID { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteEmisor {
        [XmlAttribute] public string Rfc { get; set; }
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string RegimenFiscal { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteReceptor {
        [XmlAttribute] public string Rfc { get; set; }
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string ResidenciaFiscal { get; set; }
        [XmlAttribute] public string NumRegIdTrib { get; set; }
        [XmlAttribute] public string UsoCFDI { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteConcepto {
        /// <summary>
        /// Null leaves the concept without a cfdi:Impuestos child. Deserialize sets it to null when
        /// both lists are empty.
        /// </summary>
        public ComprobanteConceptoImpuestos Impuestos { get; set; }
        [XmlAttribute] public string ClaveProdServ { get; set; }
        [XmlAttribute] public string NoIdentificacion { get; set; }
        [XmlAttribute] public decimal Cantidad { get; set; }
        [XmlAttribute] public string ClaveUnidad { get; set; }
        [XmlAttribute] public string Unidad { get; set; }
        [XmlAttribute] public string Descripcion { get; set; }
        [XmlAttribute] public decimal ValorUnitario { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
        /// <summary>
        /// The concept discount is written only when DescuentoSpecified is true. The other decimals
        /// of the concept are always written.
        /// </summary>
        [XmlAttribute] public decimal Descuento { get; set; }
        [XmlIgnore] public bool DescuentoSpecified { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteConceptoImpuestos {
        /// <summary>
        /// A null list omits the cfdi:Traslados wrapper, while an empty list writes it with no
        /// Traslado children.
        /// </summary>
        [XmlArrayItem("Traslado", IsNullable=false)]
        public List<ComprobanteConceptoImpuestosTraslado> Traslados { get; set; }
        [XmlArrayItem("Retencion", IsNullable=false)]
        public List<ComprobanteConceptoImpuestosRetencion> Retenciones { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteConceptoImpuestosTraslado {
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        /// <summary>
        /// Held as text, so the value is written exactly as assigned: "0.160000" keeps its six
        /// decimals.
        /// </summary>
        [XmlAttribute] public string TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
        /// <summary>
        /// A traslado's Importe is written only when this flag is true. The Importe of a retención
        /// has no flag and is always written.
        /// </summary>
        [XmlIgnore] public bool ImporteSpecified { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteConceptoImpuestosRetencion {
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public string TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteImpuestos {
        [XmlArrayItem("Retencion", IsNullable=false)]
        public List<ComprobanteImpuestosRetencion> Retenciones { get; set; }
        [XmlArrayItem("Traslado", IsNullable=false)]
        public List<ComprobanteImpuestosTraslado> Traslados { get; set; }
        [XmlAttribute] public decimal TotalImpuestosRetenidos { get; set; }
        /// <summary>
        /// Each total is written only when its Specified flag is true. Deserialize sets these flags
        /// from the raw text.
        /// </summary>
        [XmlIgnore] public bool TotalImpuestosRetenidosSpecified { get; set; }
        [XmlAttribute] public decimal TotalImpuestosTrasladados { get; set; }
        [XmlIgnore] public bool TotalImpuestosTrasladadosSpecified { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteImpuestosRetencion {
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteImpuestosTraslado {
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public string TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteComplemento {
        /// <summary>
        /// Raw elements such as the stamp added by AgregarComplementoTimbre live here and are
        /// written back unchanged.
        /// </summary>
        [XmlAnyElement]
        public List<XmlElement> Any { get; set; } = new List<XmlElement>();
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteAddenda {
        /// <summary>
        /// Addenda content is kept and rewritten as unmapped raw elements, like Complemento
        /// content.
        /// </summary>
        [XmlAnyElement]
        public List<XmlElement> Any { get; set; } = new List<XmlElement>();
    }

    /// <summary>
    /// Complemento TimbreFiscalDigital 1.1 de un comprobante CFDI 3.3.
    /// </summary>
    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/TimbreFiscalDigital")]
    [XmlRoot(Namespace="http://www.sat.gob.mx/TimbreFiscalDigital", IsNullable=false)]
    public class TimbreFiscalDigital : SDK4.CFDI.TimbreFiscalDigital {
        /// <summary>
        /// This class keeps its own cache, separate from any serializer of the base type, because
        /// it is built for this subclass with its XmlRoot.
        /// </summary>
        private static XmlSerializer _Serializer;

        public override string Serialize() {
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            ns.Add("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital");
            // A StringWriter gives text whose declaration names utf-16. AgregarComplementoTimbre
            // loads that string with LoadXml.
            System.IO.StringWriter writer = new System.IO.StringWriter();
            // Built on first use by either this method or Deserialize.
            if (_Serializer == null) _Serializer = new XmlSerializer(typeof(TimbreFiscalDigital));
            _Serializer.Serialize(writer, this, ns);
            return writer.ToString();
        }

        /// <summary>Obtiene el TimbreFiscalDigital del complemento de un comprobante timbrado.</summary>
        public static TimbreFiscalDigital Deserialize(Comprobante comprobanteTimbrado) {
            if (comprobanteTimbrado.Complemento != null) {
                foreach (XmlElement nodo in comprobanteTimbrado.Complemento.Any) {
                    // Returns the first element whose local name and namespace URI both match. The
                    // prefix is not compared.
                    if (nodo.LocalName == "TimbreFiscalDigital" && nodo.NamespaceURI == "http://www.sat.gob.mx/TimbreFiscalDigital") {
                        if (_Serializer == null) _Serializer = new XmlSerializer(typeof(TimbreFiscalDigital));
                        // The serializer is built for this subclass, so the result is the 3.3
                        // stamp type even when the element came from a loaded file.
                        return (TimbreFiscalDigital)_Serializer.Deserialize(new XmlNodeReader(nodo));
                    }
                }
            }
            // Thrown when Complemento is null or holds no stamp element.
            throw new System.Exception("El comprobante no contiene el complemento TimbreFiscalDigital.");
        }
    }
}

namespace Dramerel.eFact.SDK3 {
    /// <summary>Formato de la imagen del código QR; TagSAT es el formato que pide el SAT (mapa de bits).</summary>
    public enum FormatoQR { JPG = 0, PNG = 1, BMP = 2, TagSAT = BMP }
}

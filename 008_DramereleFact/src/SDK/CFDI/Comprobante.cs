/*
 * Maps a CFDI 3.2 invoice and its TimbreFiscalDigital stamp to XML through XmlSerializer, using
 * the lowercase attribute names of that schema. Comprobante.Serialize builds the XML text.
 * CadenaOriginal reuses that text, without the trailing comment, as input to the embedded 3.2
 * stylesheet. GuardarArchivo writes the text to disk, and CargarArchivo reads it back after
 * checking the version attribute. Complemento and Addenda keep their child elements as raw
 * XmlElement nodes, and TimbreFiscalDigital.Deserialize finds the stamp among them by local name
 * and namespace. Each class builds one XmlSerializer on first use and keeps it in a static field.
 */
namespace Dramerel.eFact.SDK.CFDI {
    using System.Collections.Generic;
    using System.Xml;
    using System.Xml.Serialization;

    /// <summary>
    /// Comprobante Fiscal Digital por Internet 3.2 (http://www.sat.gob.mx/cfd/3, atributos en minúsculas),
    /// al estilo de las clases que genera xsd.exe.
    /// </summary>
    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    [XmlRoot(Namespace="http://www.sat.gob.mx/cfd/3", IsNullable=false)]
    public class Comprobante {
        /// <summary>
        /// Built lazily by the Serializer property and reused by Serialize and CargarArchivo,
        /// because constructing an XmlSerializer for a type is costly.
        /// </summary>
        private static XmlSerializer _Serializer;

        /// <summary>
        /// A public field written as the xsi:schemaLocation attribute of the root. Serialize binds
        /// the xsi prefix. A loaded file that carries the attribute replaces this default;
        /// otherwise the initializer value stays.
        /// </summary>
        [XmlAttribute(AttributeName="schemaLocation", Namespace="http://www.w3.org/2001/XMLSchema-instance")]
        public string xsiSchemaLocation = "http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv32.xsd";

        /// <summary>
        /// Starts at version 3.2 with empty Emisor, Receptor, Conceptos and Impuestos, so callers
        /// can fill nested values without null checks. Complemento and Addenda stay null, so their
        /// elements are not written until a caller sets them.
        /// </summary>
        public Comprobante() {
            this.version = "3.2";
            this.Emisor = new ComprobanteEmisor();
            this.Receptor = new ComprobanteReceptor();
            this.Conceptos = new List<ComprobanteConcepto>();
            this.Impuestos = new ComprobanteImpuestos();
        }

        public ComprobanteEmisor Emisor { get; set; }
        public ComprobanteReceptor Receptor { get; set; }
        [XmlArrayItem("Concepto", IsNullable=false)]
        public List<ComprobanteConcepto> Conceptos { get; set; }
        public ComprobanteImpuestos Impuestos { get; set; }
        public ComprobanteComplemento Complemento { get; set; }
        public ComprobanteAddenda Addenda { get; set; }
        [XmlAttribute] public string version { get; set; }
        [XmlAttribute] public string serie { get; set; }
        [XmlAttribute] public string folio { get; set; }
        [XmlAttribute] public System.DateTime fecha { get; set; }
        [XmlAttribute] public string sello { get; set; }
        [XmlAttribute] public string formaDePago { get; set; }
        [XmlAttribute] public string noCertificado { get; set; }
        [XmlAttribute] public string certificado { get; set; }
        [XmlAttribute] public string condicionesDePago { get; set; }
        [XmlAttribute] public decimal subTotal { get; set; }
        /// <summary>
        /// descuento is written only when descuentoSpecified is true. Setting descuento = 10.50m
        /// alone leaves the attribute out of the XML.
        /// </summary>
        [XmlAttribute] public decimal descuento { get; set; }
        [XmlIgnore] public bool descuentoSpecified { get; set; }
        /// <summary>
        /// Held as text, so it is written exactly as assigned and left out when null.
        /// </summary>
        [XmlAttribute] public string TipoCambio { get; set; }
        [XmlAttribute] public string Moneda { get; set; }
        /// <summary>
        /// Decimal attributes that have no Specified flag, such as subTotal and total, are always
        /// written, even when they are zero.
        /// </summary>
        [XmlAttribute] public decimal total { get; set; }
        [XmlAttribute] public string tipoDeComprobante { get; set; }
        [XmlAttribute] public string metodoDePago { get; set; }
        [XmlAttribute] public string LugarExpedicion { get; set; }
        [XmlAttribute] public string NumCtaPago { get; set; }

        /// <summary>Cadena original del comprobante (CadOri_3_2).</summary>
        [XmlIgnore]
        public string CadenaOriginal {
            // Calls Serialize(false), because Serialize(true) would call back into this property
            // and never return. The stylesheet runs over that text, and surrounding whitespace is
            // trimmed from its output.
            get { return Dramerel.eFact.SDK.Utilerias.Transformador.Transformar(Dramerel.eFact.SDK.Properties.Resources.cadenaoriginal_3_2, this.Serialize(false)).Trim(); }
        }

        private static XmlSerializer Serializer {
            get {
                if (_Serializer == null) _Serializer = new XmlSerializer(typeof(Comprobante));
                return _Serializer;
            }
        }

        /// <summary>
        /// Serializa el comprobante; con includeOriginalString agrega al final un comentario con la cadena original.
        /// </summary>
        public virtual string Serialize(bool includeOriginalString) {
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            // Binding cfdi and xsi gives the cfdi:… element names and xsi:schemaLocation instead
            // of prefixes the serializer would generate.
            ns.Add("cfdi", "http://www.sat.gob.mx/cfd/3");
            ns.Add("xsi", "http://www.w3.org/2001/XMLSchema-instance");
            using (System.IO.MemoryStream ms = new System.IO.MemoryStream()) {
                // With Entitize, line breaks inside attribute values are written as character
                // references. Plain line breaks in attributes would be turned into spaces when the
                // XML is parsed again.
                XmlWriterSettings settings = new XmlWriterSettings { Encoding = System.Text.Encoding.UTF8, Indent = true, NewLineHandling = NewLineHandling.Entitize };
                // The writer is disposed before ms is read, which flushes its buffered output into
                // the stream.
                using (XmlWriter writer = XmlWriter.Create(ms, settings))
                    Serializer.Serialize(writer, this, ns);
                // Encoding.UTF8 makes the writer emit a byte order mark, and GetString keeps it as
                // a leading U+FEFF character. Trimming it makes the string start at the XML
                // declaration.
                string xml = System.Text.Encoding.UTF8.GetString(ms.ToArray()).TrimStart('\uFEFF');
                // The original string is appended after the root element inside an XML comment.
                // Computing it serializes the comprobante a second time.
                return includeOriginalString ? xml + string.Format("\n<!-- Cadena Original {0} -->\n", this.CadenaOriginal) : xml;
            }
        }

        /// <summary>Guarda el comprobante en un archivo (UTF-8).</summary>
        public virtual void GuardarArchivo(string fileName, bool includeOriginalString = true) {
            // WriteAllText with Encoding.UTF8 writes a byte order mark to the file, even though
            // Serialize removed it from the string. A trailing newline is added.
            System.IO.File.WriteAllText(fileName, this.Serialize(includeOriginalString) + System.Environment.NewLine, System.Text.Encoding.UTF8);
        }

        /// <summary>Carga un comprobante CFDI 3.2 desde un archivo.</summary>
        public static Comprobante CargarArchivo(string fileName) {
            string xml = System.IO.File.ReadAllText(fileName, System.Text.Encoding.UTF8);
            XmlDocument documento = new XmlDocument();
            // With no resolver, any external DTD or entity the file references is not fetched
            // during this first parse, which exists only for the version check.
            documento.XmlResolver = null;
            documento.LoadXml(xml);
            // Compares the root's lowercase version attribute exactly. A 3.3 file uses Version
            // instead, so this check rejects it.
            if (documento.DocumentElement.GetAttribute("version") != "3.2")
                throw new System.Exception("La version de archivo a cargar es diferente a la esperada: CFDI 3.2.");
            using (System.IO.StringReader reader = new System.IO.StringReader(xml)) {
                // The same text is parsed a second time, now by the serializer, to build the
                // object.
                Comprobante comprobante = (Comprobante)Serializer.Deserialize(XmlReader.Create(reader));
                if (comprobante.Impuestos != null) {
                    // Empty tax lists become null, so saving the loaded invoice again writes no
                    // empty Retenciones or Traslados element. This uses the helper on the 3.3
                    // class.
                    comprobante.Impuestos.Retenciones = SDK3.CFDI.Comprobante.NuloSiVacia(comprobante.Impuestos.Retenciones);
                    comprobante.Impuestos.Traslados = SDK3.CFDI.Comprobante.NuloSiVacia(comprobante.Impuestos.Traslados);
                }
                return comprobante;
            }
        }
    }

    /// <summary>
    /// RegimenFiscal uses XmlElement, so each entry becomes a direct cfdi:RegimenFiscal child of
    /// Emisor with no wrapping list element. A null list writes none.
    /// </summary>
    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteEmisor {
        [XmlElement("RegimenFiscal")]
        public List<ComprobanteEmisorRegimenFiscal> RegimenFiscal { get; set; }
        [XmlAttribute] public string rfc { get; set; }
        [XmlAttribute] public string nombre { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteEmisorRegimenFiscal {
        [XmlAttribute] public string Regimen { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteReceptor {
        [XmlAttribute] public string rfc { get; set; }
        [XmlAttribute] public string nombre { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteConcepto {
        [XmlAttribute] public decimal cantidad { get; set; }
        [XmlAttribute] public string unidad { get; set; }
        [XmlAttribute] public string noIdentificacion { get; set; }
        [XmlAttribute] public string descripcion { get; set; }
        [XmlAttribute] public decimal valorUnitario { get; set; }
        [XmlAttribute] public decimal importe { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteImpuestos {
        /// <summary>
        /// The list is written as a cfdi:Retenciones wrapper holding one cfdi:Retencion per entry.
        /// A null list omits the wrapper; an empty list writes it with no children.
        /// </summary>
        [XmlArrayItem("Retencion", IsNullable=false)]
        public List<ComprobanteImpuestosRetencion> Retenciones { get; set; }
        [XmlArrayItem("Traslado", IsNullable=false)]
        public List<ComprobanteImpuestosTraslado> Traslados { get; set; }
        [XmlAttribute] public decimal totalImpuestosRetenidos { get; set; }
        /// <summary>
        /// The total is written only when its Specified flag is true. Without the flag, a total of
        /// 0 would always be written.
        /// </summary>
        [XmlIgnore] public bool totalImpuestosRetenidosSpecified { get; set; }
        [XmlAttribute] public decimal totalImpuestosTrasladados { get; set; }
        [XmlIgnore] public bool totalImpuestosTrasladadosSpecified { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteImpuestosRetencion {
        [XmlAttribute] public string impuesto { get; set; }
        [XmlAttribute] public decimal importe { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteImpuestosTraslado {
        [XmlAttribute] public string impuesto { get; set; }
        [XmlAttribute] public decimal tasa { get; set; }
        [XmlAttribute] public decimal importe { get; set; }
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteComplemento {
        /// <summary>
        /// XmlAnyElement gathers every child element of Complemento as a raw XmlElement and writes
        /// it back as is. The list starts empty, so Add needs no null check.
        /// </summary>
        [XmlAnyElement]
        public List<XmlElement> Any { get; set; } = new List<XmlElement>();
    }

    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/cfd/3")]
    public class ComprobanteAddenda {
        /// <summary>
        /// Addenda content is treated the same way as Complemento content: it is kept and written
        /// as unmapped raw elements.
        /// </summary>
        [XmlAnyElement]
        public List<XmlElement> Any { get; set; } = new List<XmlElement>();
    }

    /// <summary>
    /// Complemento TimbreFiscalDigital 1.0 de un comprobante CFDI 3.2.
    /// </summary>
    [XmlType(AnonymousType=true, Namespace="http://www.sat.gob.mx/TimbreFiscalDigital")]
    [XmlRoot(Namespace="http://www.sat.gob.mx/TimbreFiscalDigital", IsNullable=false)]
    public class TimbreFiscalDigital {
        /// <summary>
        /// A separate cache for the stamp type, built on first use by its Serializer property.
        /// </summary>
        private static XmlSerializer _Serializer;

        /// <summary>
        /// Defaults to 1.0 when the stamp is built in code. A deserialized stamp takes the value
        /// from its attribute.
        /// </summary>
        [XmlAttribute] public string version { get; set; } = "1.0";
        [XmlAttribute] public string UUID { get; set; }
        [XmlAttribute] public System.DateTime FechaTimbrado { get; set; }
        [XmlAttribute] public string selloCFD { get; set; }
        [XmlAttribute] public string noCertificadoSAT { get; set; }
        [XmlAttribute] public string selloSAT { get; set; }

        /// <summary>Cadena original del complemento de certificación digital del SAT.</summary>
        [XmlIgnore]
        public string CadenaOriginalTimbreFiscalDigital {
            get {
                XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
                // Binds tfd so the stamp is serialized as tfd:TimbreFiscalDigital before the TFD
                // stylesheet reads it.
                ns.Add("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital");
                // A StringWriter produces a string whose XML declaration names utf-16. The
                // transform receives that string directly.
                System.IO.StringWriter writer = new System.IO.StringWriter();
                Serializer.Serialize(writer, this, ns);
                // The transform output is returned as produced, without the Trim that
                // Comprobante.CadenaOriginal applies.
                return Dramerel.eFact.SDK.Utilerias.Transformador.Transformar(Dramerel.eFact.SDK.Properties.Resources.cadenaoriginal_TFD_1_1, writer.ToString());
            }
        }

        private static XmlSerializer Serializer {
            get {
                if (_Serializer == null) _Serializer = new XmlSerializer(typeof(TimbreFiscalDigital));
                return _Serializer;
            }
        }

        /// <summary>Obtiene el TimbreFiscalDigital del complemento de un comprobante timbrado.</summary>
        public static TimbreFiscalDigital Deserialize(Comprobante comprobanteTimbrado) {
            // Walks the raw complemento elements in order and returns the first one whose local
            // name and namespace URI both match. The prefix is not compared.
            if (comprobanteTimbrado.Complemento != null) {
                foreach (XmlElement nodo in comprobanteTimbrado.Complemento.Any)
                    if (nodo.LocalName == "TimbreFiscalDigital" && nodo.NamespaceURI == "http://www.sat.gob.mx/TimbreFiscalDigital")
                        return (TimbreFiscalDigital)Serializer.Deserialize(new XmlNodeReader(nodo));
            }
            // Reached when Complemento is null or holds no stamp element. eFact.GenerarQC gets
            // this exception instead of a null.
            throw new System.Exception("El comprobante no contiene el complemento TimbreFiscalDigital.");
        }
    }
}

/*
 * Models the stamp complement. It is serialized with a tfd prefix and recovered from the
 * Complemento elements of a stamped comprobante. Its original string comes from running
 * Transformador with an embedded resource over its own serialized XML. One lazily created static
 * XmlSerializer serves Serialize and both Deserialize overloads.
 */
namespace Dramerel.eFact.SDK4.CFDI {
    using System.Xml.Serialization;

    /// <summary>
    /// Complemento TimbreFiscalDigital 1.1 (http://www.sat.gob.mx/TimbreFiscalDigital) que el PAC agrega al comprobante.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/TimbreFiscalDigital")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://www.sat.gob.mx/TimbreFiscalDigital", IsNullable=false)]
    public class TimbreFiscalDigital {
        private static XmlSerializer _Serializer;

        [XmlAttribute] public string Version { get; set; } = "1.1";
        [XmlAttribute] public string UUID { get; set; }
        [XmlAttribute] public System.DateTime FechaTimbrado { get; set; }
        [XmlAttribute] public string RfcProvCertif { get; set; }
        [XmlAttribute] public string Leyenda { get; set; }
        [XmlAttribute] public string SelloCFD { get; set; }
        [XmlAttribute] public string NoCertificadoSAT { get; set; }
        [XmlAttribute] public string SelloSAT { get; set; }

        /// <summary>
        /// Cadena original del complemento de certificación digital del SAT.
        /// </summary>
        [XmlIgnore]
        public string CadenaOriginalTimbreFiscalDigital {
            // Each read serializes the current attribute values again and transforms them, so
            // later changes show up, at the cost of repeating the work.
            get { return Dramerel.eFact.SDK.Utilerias.Transformador.Transformar(Dramerel.eFact.SDK.Properties.Resources.cadenaoriginal_TFD_1_1, this.Serialize()); }
        }

        private static XmlSerializer Serializer {
            get {
                // Created on first use and reused afterwards, which avoids building a serializer
                // on every call.
                if (_Serializer == null) _Serializer = new XmlSerializer(typeof(TimbreFiscalDigital));
                return _Serializer;
            }
        }

        public virtual string Serialize() {
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            ns.Add("tfd", "http://www.sat.gob.mx/TimbreFiscalDigital");
            System.IO.StringWriter writer = new System.IO.StringWriter();
            Serializer.Serialize(writer, this, ns);
            return writer.ToString();
        }

        /// <summary>
        /// Obtiene el TimbreFiscalDigital del complemento de un comprobante timbrado.
        /// </summary>
        public static TimbreFiscalDigital Deserialize(Comprobante comprobanteTimbrado) {
            // Matching uses the local name and namespace URI, so any prefix is accepted. The first
            // matching element wins and is parsed from its OuterXml.
            if (comprobanteTimbrado.Complemento != null) {
                foreach (System.Xml.XmlElement nodo in comprobanteTimbrado.Complemento.Any) {
                    if (nodo.LocalName == "TimbreFiscalDigital" && nodo.NamespaceURI == "http://www.sat.gob.mx/TimbreFiscalDigital")
                        return Deserialize(nodo.OuterXml);
                }
            }
            // Reached both when Complemento is null and when no element in it matches.
            throw new System.Exception("El comprobante no contiene el complemento TimbreFiscalDigital.");
        }

        public static TimbreFiscalDigital Deserialize(string xml) {
            using (System.IO.StringReader reader = new System.IO.StringReader(xml))
                return (TimbreFiscalDigital)Serializer.Deserialize(System.Xml.XmlReader.Create(reader));
        }
    }
}

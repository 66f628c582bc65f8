namespace Dramerel.eFact.SDK4.CFDI {
    using System.Xml.Serialization;
    #pragma warning disable 1591

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/leyendasFiscales")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://www.sat.gob.mx/leyendasFiscales", IsNullable=false)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
    [System.Runtime.InteropServices.ComVisible(true)]
    [System.Runtime.InteropServices.Guid("0B7B3682-F424-48AD-9223-8950DFB0CE6C")]
    public class LeyendasFiscales {
    
        private static System.Xml.Serialization.XmlSerializer _Serializer;
    
        private System.Collections.Generic.List<LeyendasFiscalesLeyenda> leyendaField;
    
        private string versionField;
    

        private static System.Xml.Serialization.XmlSerializer Serializer {
            get {
                if ((_Serializer == null)) {
                    _Serializer = new System.Xml.Serialization.XmlSerializer(typeof(LeyendasFiscales));
                }
                return _Serializer;
            }
        }

        #region Serialize/Deserialize

        /// <summary>
        /// Serializa el objeto LeyendasFiscales en un documento XML
        /// </summary>
        /// <returns>string XML</returns>
        public virtual string Serialize() {
            System.Text.Encoding enc = System.Text.Encoding.UTF8;
            System.IO.StreamReader stg = null;
            System.IO.MemoryStream ms = null;
            try {
                ms = new System.IO.MemoryStream();
                System.Xml.XmlWriterSettings settings = new System.Xml.XmlWriterSettings();
                settings.Encoding = enc;
                settings.Indent = true;
                settings.NewLineHandling = System.Xml.NewLineHandling.Entitize;
                System.Xml.XmlWriter xw = System.Xml.XmlWriter.Create(ms, settings);

                
                System.Xml.Serialization.XmlSerializerNamespaces ns = new System.Xml.Serialization.XmlSerializerNamespaces();
                ns.Add("leyendasFisc", "http://www.sat.gob.mx/leyendasFiscales");
                Serializer.Serialize(xw, this, ns);
                ms.Seek(0, System.IO.SeekOrigin.Begin);
                stg = new System.IO.StreamReader(ms);
                return stg.ReadToEnd();
            }
            finally {
                if ((stg != null)) {
                    stg.Dispose();
                }
                if ((ms != null)) {
                    ms.Dispose();
                }
            }
        }
    
        /// <summary>
        /// Deserializa el complemento LeyendasFiscales contenido en el comprobante
        /// </summary>
        /// <param name="comprobanteFirmado">Comprobante que contiene el complemento</param>
        /// <returns>Objeto LeyendasFiscales</returns>
        public static LeyendasFiscales Deserialize(Comprobante comprobanteFirmado) {
            System.Xml.XmlElement element = null;
            foreach (System.Xml.XmlElement child in comprobanteFirmado.Complemento.Any) {
                if (child.Name.Equals("leyendasFisc:LeyendasFiscales"
                                , System.StringComparison.InvariantCultureIgnoreCase))
                {
                    element = child;
                    break;
                }
            }

            if (element == null) {
                return null;
            }
            string xml = element.OuterXml;
            return Deserialize(xml);
        }

        public static LeyendasFiscales Deserialize(string xml)
        {
            System.IO.StringReader stringReader = null;
            try {
                stringReader = new System.IO.StringReader(xml);
                return ((LeyendasFiscales)(Serializer.Deserialize(System.Xml.XmlReader.Create(stringReader))));
            }
            finally {
                if (stringReader != null) {
                    stringReader.Dispose();
                }
            }
        }
        #endregion

        public LeyendasFiscales() {
            this.versionField = "1.0";
        }
    
        [System.Xml.Serialization.XmlElementAttribute("Leyenda")]
        public System.Collections.Generic.List<LeyendasFiscalesLeyenda> Leyenda {
            get {
                return this.leyendaField;
            }
            set {
                this.leyendaField = value;
            }
        }
    
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string version {
            get {
                return this.versionField;
            }
            set {
                this.versionField = value;
            }
        }
    }
    #pragma warning restore 1591
}

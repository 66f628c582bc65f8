namespace Dramerel.eFact.SDK3.CFDI
{
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Xml;
    using System.Xml.Serialization;
    
    
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/registrofiscal")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://www.sat.gob.mx/registrofiscal", IsNullable=false)]
    [System.SerializableAttribute()]
    [DebuggerStepThrough()]
    [GeneratedCode("xsd", "4.0.30319.1")]
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [GuidAttribute("E5A19F52-5F9B-4FA2-A3F1-B3ACA5A9A17A")]
    [DesignerCategory("code")]
    public class CFDIRegistroFiscal {
        
        private static System.Xml.Serialization.XmlSerializer _Serializer;
        
        private string versionField;
        
        private string folioField;
        
        private static System.Xml.Serialization.XmlSerializer Serializer
        {
            get
            {
                if ((_Serializer == null))
                {
                    _Serializer = new System.Xml.Serialization.XmlSerializer(typeof(CFDIRegistroFiscal));
                }
                return _Serializer;
            }
        }

        public virtual string Serialize()
        {
            System.Text.Encoding encoding = System.Text.Encoding.UTF8;
            StreamReader sr = null;
            MemoryStream ms = null;

            try
            {
                ms = new MemoryStream();
                
                System.Xml.XmlWriterSettings xws = new System.Xml.XmlWriterSettings();
                    xws.Encoding = encoding;
                    xws.Indent = true;
                    xws.NewLineHandling = System.Xml.NewLineHandling.Entitize;

                System.Xml.XmlWriter xw = System.Xml.XmlWriter.Create(ms, xws);

                var ns = new XmlSerializerNamespaces();
                    ns.Add("registrofiscal", "http://www.sat.gob.mx/registrofiscal");

                CFDIRegistroFiscal.Serializer.Serialize(xw, this, ns);

                ms.Seek(0, SeekOrigin.Begin);
                sr = new StreamReader(ms);
                
                return sr.ReadToEnd();
            }
            finally
            {
                if (sr != null) { sr.Dispose(); }
                if (ms != null) { ms.Dispose(); }
            }
        }

        public static CFDIRegistroFiscal Deserialize(Comprobante comprobanteFirmado)
        {
            System.Xml.XmlElement registroFiscalElement = null;
            foreach (System.Xml.XmlElement registroFiscalNode in comprobanteFirmado.Complemento.Any)
            {
                if (registroFiscalNode.Name.Equals("registrofiscal:CFDIRegistroFiscal", System.StringComparison.InvariantCultureIgnoreCase))
                {
                    registroFiscalElement = registroFiscalNode;
                    break;
                }
            }
            if (registroFiscalElement == null)
            {
                return null;
            }
            return Deserialize(registroFiscalElement.OuterXml);
        }
        
        public static CFDIRegistroFiscal Deserialize(string xml)
        {
            StringReader sr = null;
            try
            {
                sr = new StringReader(xml);

                return (CFDIRegistroFiscal)CFDIRegistroFiscal.Serializer.Deserialize(System.Xml.XmlReader.Create(sr));
            }
            finally
            {
                if (sr != null) { sr.Dispose(); }
            }
        }
        
        public CFDIRegistroFiscal() {
            this.versionField = "1.0";
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Version {
            get {
                return this.versionField;
            }
            set {
                this.versionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Folio {
            get {
                return this.folioField;
            }
            set {
                this.folioField = value;
            }
        }
    }
}

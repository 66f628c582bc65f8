namespace Dramerel.eFact.SDK.Retenciones {
    using System.Xml.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/operacionesconderivados")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/operacionesconderivados", IsNullable=false)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
    [System.Runtime.InteropServices.ComVisible(true)]
    [System.Runtime.InteropServices.Guid("0A1960B8-7FF1-4A7B-B745-9E07CD85C71C")]
    public class Operacionesconderivados {
        
        private static System.Xml.Serialization.XmlSerializer _Serializer;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string versionField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal montGanAcumField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal montPerdDedField;

        private static System.Xml.Serialization.XmlSerializer Serializer {
            get {
                if ((_Serializer == null)) {
                    _Serializer = new System.Xml.Serialization.XmlSerializer(typeof(Operacionesconderivados));
                }
                return _Serializer;
            }
        }
        #region Serialize/Deserialize
        /// <summary>
        /// Serializes current Operacionesconderivados object into an XML document
        /// </summary>
        /// <returns>string XML value</returns>
        public virtual string Serialize() {
            System.Xml.Serialization.XmlSerializerNamespaces ns = new System.Xml.Serialization.XmlSerializerNamespaces();
            ns.Add("operacionesconderivados", "http://www.sat.gob.mx/esquemas/retencionpago/1/operacionesconderivados");

            XmlHelper _XmlHelper = new XmlHelper();
            return _XmlHelper.serialize(this, Serializer, ns);
        }


        #endregion
        
        public Operacionesconderivados() {
            this.versionField = "1.0";
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="Version")]
        public string Version {
            get {
                return this.versionField;
            }
            set {
                this.versionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="MontGanAcum")]
        public decimal MontGanAcum {
            get {
                return this.montGanAcumField;
            }
            set {
                this.montGanAcumField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="MontPerdDed")]
        public decimal MontPerdDed {
            get {
                return this.montPerdDedField;
            }
            set {
                this.montPerdDedField = value;
            }
        }
    }
}

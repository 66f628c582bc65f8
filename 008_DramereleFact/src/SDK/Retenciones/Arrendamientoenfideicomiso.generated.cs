#pragma warning disable 1591

namespace Dramerel.eFact.SDK.Retenciones {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/arrendamientoenfideicomiso")]
    [System.Xml.Serialization.XmlRootAttribute("Arrendamientoenfideicomiso", Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/arrendamientoenfideicomiso", IsNullable=false)]
    [System.Runtime.InteropServices.ComVisibleAttribute(true)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
    [System.Runtime.InteropServices.GuidAttribute("D9143BBF-9F32-4826-B995-7522D135F099")]
    public class Arrendamientoenfideicomiso {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string versionField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal pagProvEfecPorFiducField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal rendimFideicomField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal deduccCorrespField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montTotRetField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montResFiscDistFibrasField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montOtrosConceptDistrField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string descrMontOtrosConceptDistrField;
        
        private static System.Xml.Serialization.XmlSerializer _Serializer;
        
        private static System.Xml.Serialization.XmlSerializer Serializer {
            get {
                if ((_Serializer == null)) {
                    _Serializer = new System.Xml.Serialization.XmlSerializer(typeof(Arrendamientoenfideicomiso));
                }
                return _Serializer;
            }
        }

        public virtual string Serialize() {
            System.Xml.Serialization.XmlSerializerNamespaces namespaces = new System.Xml.Serialization.XmlSerializerNamespaces();
            namespaces.Add("arrendamiento", "http://www.sat.gob.mx/esquemas/retencionpago/1/arrendamientoenfideicomiso");
            XmlHelper helper = new XmlHelper();
            return helper.serialize(this, Serializer, namespaces);
        }
        
        public Arrendamientoenfideicomiso() {
            this.versionField = "1.0";
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Version {
            get {
                return this.versionField;
            }
            set {
                this.versionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal PagProvEfecPorFiduc {
            get {
                return this.pagProvEfecPorFiducField;
            }
            set {
                this.pagProvEfecPorFiducField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal RendimFideicom {
            get {
                return this.rendimFideicomField;
            }
            set {
                this.rendimFideicomField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal DeduccCorresp {
            get {
                return this.deduccCorrespField;
            }
            set {
                this.deduccCorrespField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal MontTotRet {
            get {
                if ((this.montTotRetField == null)) {
                    return 0;
                }
                else {
                    return this.montTotRetField.GetValueOrDefault();
                }
            }
            set {
                this.montTotRetField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontTotRetSpecified {
            get {
                return this.montTotRetField.HasValue;
            }
            set {
                if ((value == false)) {
                    this.montTotRetField = null;
                }
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal MontResFiscDistFibras {
            get {
                if ((this.montResFiscDistFibrasField == null)) {
                    return 0;
                }
                else {
                    return this.montResFiscDistFibrasField.GetValueOrDefault();
                }
            }
            set {
                this.montResFiscDistFibrasField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontResFiscDistFibrasSpecified {
            get {
                return this.montResFiscDistFibrasField.HasValue;
            }
            set {
                if ((value == false)) {
                    this.montResFiscDistFibrasField = null;
                }
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal MontOtrosConceptDistr {
            get {
                if ((this.montOtrosConceptDistrField == null)) {
                    return 0;
                }
                else {
                    return this.montOtrosConceptDistrField.GetValueOrDefault();
                }
            }
            set {
                this.montOtrosConceptDistrField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontOtrosConceptDistrSpecified {
            get {
                return this.montOtrosConceptDistrField.HasValue;
            }
            set {
                if ((value == false)) {
                    this.montOtrosConceptDistrField = null;
                }
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string DescrMontOtrosConceptDistr {
            get {
                return this.descrMontOtrosConceptDistrField;
            }
            set {
                this.descrMontOtrosConceptDistrField = value;
            }
        }
    }
}

#pragma warning restore 1591

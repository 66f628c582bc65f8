#pragma warning disable 1591

namespace Dramerel.eFact.SDK.Retenciones {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1")]
    [System.Xml.Serialization.XmlRootAttribute("RetencionesTotales")]
    [System.Runtime.InteropServices.ComVisibleAttribute(true)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
    [System.Runtime.InteropServices.GuidAttribute("922CF80C-2CEF-4C2D-B0B8-7DA75AEEA9B5")]
    public class RetencionesTotales {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Collections.Generic.List<RetencionesTotalesImpRetenidos> impRetenidosField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal montoTotOperacionField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal montoTotGravField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal montoTotExentField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal montoTotRetField;

        public RetencionesTotales() {
            this.impRetenidosField = new System.Collections.Generic.List<RetencionesTotalesImpRetenidos>();
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ImpRetenidos")]
        public System.Collections.Generic.List<RetencionesTotalesImpRetenidos> ImpRetenidos {
            get {
                return this.impRetenidosField;
            }
            set {
                this.impRetenidosField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="montoTotOperacion")]
        public decimal MontoTotOperacion {
            get {
                return this.montoTotOperacionField;
            }
            set {
                this.montoTotOperacionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="montoTotGrav")]
        public decimal MontoTotGrav {
            get {
                return this.montoTotGravField;
            }
            set {
                this.montoTotGravField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="montoTotExent")]
        public decimal MontoTotExent {
            get {
                return this.montoTotExentField;
            }
            set {
                this.montoTotExentField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="montoTotRet")]
        public decimal MontoTotRet {
            get {
                return this.montoTotRetField;
            }
            set {
                this.montoTotRetField = value;
            }
        }

        public void AgregarImpuestoRetenido(RetencionesTotalesImpRetenidos impuestoRetenido) {
            this.ImpRetenidos.Add(impuestoRetenido);
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1")]
    [System.Xml.Serialization.XmlRootAttribute("RetencionesTotalesImpRetenidos")]
    [System.Runtime.InteropServices.ComVisibleAttribute(true)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
    [System.Runtime.InteropServices.GuidAttribute("E325E2E8-DD66-484C-8616-4029FAD4F684")]
    public class RetencionesTotalesImpRetenidos {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> baseRetField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<RetencionesTotalesImpRetenidosImpuesto> impuestoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal montoRetField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private RetencionesTotalesImpRetenidosTipoPagoRet tipoPagoRetField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal BaseRet {
            get {
                if ((this.baseRetField == null)) {
                    return 0;
                }
                else {
                    return this.baseRetField.GetValueOrDefault();
                }
            }
            set {
                this.baseRetField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool BaseRetSpecified {
            get {
                return this.baseRetField.HasValue;
            }
            set {
                if ((value == false)) {
                    this.baseRetField = null;
                }
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public RetencionesTotalesImpRetenidosImpuesto Impuesto {
            get {
                if ((this.impuestoField == null)) {
                    return RetencionesTotalesImpRetenidosImpuesto.Item01;
                }
                else {
                    return this.impuestoField.GetValueOrDefault();
                }
            }
            set {
                this.impuestoField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ImpuestoSpecified {
            get {
                return this.impuestoField.HasValue;
            }
            set {
                if ((value == false)) {
                    this.impuestoField = null;
                }
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="montoRet")]
        public decimal MontoRet {
            get {
                return this.montoRetField;
            }
            set {
                this.montoRetField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public RetencionesTotalesImpRetenidosTipoPagoRet TipoPagoRet {
            get {
                return this.tipoPagoRetField;
            }
            set {
                this.tipoPagoRetField = value;
            }
        }

        public void SetTipoDePago(string tipoPago) {
          if (tipoPago.Equals("Pagodefinitivo", System.StringComparison.InvariantCultureIgnoreCase)) {
            this.TipoPagoRet = RetencionesTotalesImpRetenidosTipoPagoRet.Pagodefinitivo;
            return;
          }

          if (tipoPago.Equals("Pagoprovisional", System.StringComparison.InvariantCultureIgnoreCase)) {
            this.TipoPagoRet = RetencionesTotalesImpRetenidosTipoPagoRet.Pagoprovisional;
            return;
          }

          this.TipoPagoRet = RetencionesTotalesImpRetenidosTipoPagoRet.Pagodefinitivo;
        }
        
        public void SetTipoImpuesto(string tipoImpuesto) {
          if (tipoImpuesto.Equals("01", System.StringComparison.InvariantCultureIgnoreCase)) {
            this.Impuesto = RetencionesTotalesImpRetenidosImpuesto.Item01;
            return;
          }

          if (tipoImpuesto.Equals("02", System.StringComparison.InvariantCultureIgnoreCase)) {
            this.Impuesto = RetencionesTotalesImpRetenidosImpuesto.Item02;
            return;
          }

          if (tipoImpuesto.Equals("03", System.StringComparison.InvariantCultureIgnoreCase)) {
            this.Impuesto = RetencionesTotalesImpRetenidosImpuesto.Item03;
            return;
          }
        }
    }
}

#pragma warning restore 1591

/*
 * Models the document-level tax section for XmlSerializer: a withholding list, a transfer list and
 * two optional totals, with each list item a small record of its own. The totals are plain stored
 * decimals. Nothing sums the lists into them, so the caller fills both totals and turns on their
 * Specified flags. The Order values fix the element sequence: withholdings, transfers, then the
 * two totals. Each Clone is a shallow MemberwiseClone.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Web.Services;
using System.Xml.Serialization;

namespace Dramerel.eFact.SDK5 {
    
    
    [DebuggerStepThrough()]
    public class ComprobanteImpuestos {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private List<ComprobanteImpuestosRetencion> retencionesField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private List<ComprobanteImpuestosTraslado> trasladosField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal totalImpuestosRetenidosField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private bool totalImpuestosRetenidosFieldSpecified;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal totalImpuestosTrasladadosField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private bool totalImpuestosTrasladadosFieldSpecified;

        /// <summary>
        /// Both lists start empty so Add works at once. A non-null empty list still yields an empty
        /// wrapper element, so set it to null to omit the section.
        /// </summary>
        public ComprobanteImpuestos() {
            this.trasladosField = new List<ComprobanteImpuestosTraslado>();
            this.retencionesField = new List<ComprobanteImpuestosRetencion>();
        }
        
        /// <summary>
        /// Order 0 puts withholdings first, the reverse of the per-concept tax class, where
        /// transfers lead.
        /// </summary>
        [System.Xml.Serialization.XmlArrayAttribute(Order=0)]
        [System.Xml.Serialization.XmlArrayItemAttribute("Retencion", IsNullable=false)]
        public List<ComprobanteImpuestosRetencion> Retenciones {
            get {
                return this.retencionesField;
            }
            set {
                this.retencionesField = value;
            }
        }
        
        /// <summary>
        /// Written as a Traslados wrapper of Traslado elements; IsNullable false keeps null entries
        /// from becoming nil elements.
        /// </summary>
        [System.Xml.Serialization.XmlArrayAttribute(Order=1)]
        [System.Xml.Serialization.XmlArrayItemAttribute("Traslado", IsNullable=false)]
        public List<ComprobanteImpuestosTraslado> Traslados {
            get {
                return this.trasladosField;
            }
            set {
                this.trasladosField = value;
            }
        }
        
        /// <summary>
        /// Not computed from Retenciones. With withholdings of 10.00 and 6.67, the caller sets
        /// 16.67 here and TotalImpuestosRetenidosSpecified to true, or the total is left out.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public decimal TotalImpuestosRetenidos {
            get {
                return this.totalImpuestosRetenidosField;
            }
            set {
                this.totalImpuestosRetenidosField = value;
            }
        }
        
        /// <summary>
        /// The serializer reads this flag, by its name, to decide whether to write the total; it is
        /// set true on reading when the element is present.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TotalImpuestosRetenidosSpecified {
            get {
                return this.totalImpuestosRetenidosFieldSpecified;
            }
            set {
                this.totalImpuestosRetenidosFieldSpecified = value;
            }
        }
        
        /// <summary>
        /// Also caller-filled: transfers of 16.00 and 32.00 call for 48.00 here, with
        /// TotalImpuestosTrasladadosSpecified true.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public decimal TotalImpuestosTrasladados {
            get {
                return this.totalImpuestosTrasladadosField;
            }
            set {
                this.totalImpuestosTrasladadosField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TotalImpuestosTrasladadosSpecified {
            get {
                return this.totalImpuestosTrasladadosFieldSpecified;
            }
            set {
                this.totalImpuestosTrasladadosFieldSpecified = value;
            }
        }
        
        /// <summary>
        /// Retorna un clon del objeto actual.
        /// </summary>
        public virtual ComprobanteImpuestos Clone() {
            // Shares both lists with the source, so adding a tax to the clone changes the original
            // section too.
            return ((ComprobanteImpuestos)(this.MemberwiseClone()));
        }
    }
    
    /// <summary>
    /// Holds only the tax kind and the amount, with no base or rate; Importe has no Specified flag
    /// and is always written.
    /// </summary>
    [DebuggerStepThrough()]
    public class ComprobanteImpuestosRetencion {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_Impuesto impuestoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal importeField;
        
        public c_Impuesto Impuesto {
            get {
                return this.impuestoField;
            }
            set {
                this.impuestoField = value;
            }
        }
        
        public decimal Importe {
            get {
                return this.importeField;
            }
            set {
                this.importeField = value;
            }
        }
        
        /// <summary>
        /// Retorna un clon del objeto actual.
        /// </summary>
        public virtual ComprobanteImpuestosRetencion Clone() {
            return ((ComprobanteImpuestosRetencion)(this.MemberwiseClone()));
        }
    }
    
    /// <summary>
    /// Same members and Specified pattern as the per-concept transfer, but a separate type.
    /// Per-concept items must be copied into new instances of this type, not added directly.
    /// </summary>
    [DebuggerStepThrough()]
    public class ComprobanteImpuestosTraslado {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal baseField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_Impuesto impuestoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_TipoFactor tipoFactorField;
        
        /// <summary>
        /// Written only with TasaOCuotaSpecified true. Base 200 and TasaOCuota 0.16 still need
        /// Importe 32 assigned by the caller, and ImporteSpecified true.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal tasaOCuotaField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private bool tasaOCuotaFieldSpecified;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal importeField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private bool importeFieldSpecified;
        
        public decimal Base {
            get {
                return this.baseField;
            }
            set {
                this.baseField = value;
            }
        }
        
        public c_Impuesto Impuesto {
            get {
                return this.impuestoField;
            }
            set {
                this.impuestoField = value;
            }
        }
        
        public c_TipoFactor TipoFactor {
            get {
                return this.tipoFactorField;
            }
            set {
                this.tipoFactorField = value;
            }
        }
        
        public decimal TasaOCuota {
            get {
                return this.tasaOCuotaField;
            }
            set {
                this.tasaOCuotaField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TasaOCuotaSpecified {
            get {
                return this.tasaOCuotaFieldSpecified;
            }
            set {
                this.tasaOCuotaFieldSpecified = value;
            }
        }
        
        public decimal Importe {
            get {
                return this.importeField;
            }
            set {
                this.importeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ImporteSpecified {
            get {
                return this.importeFieldSpecified;
            }
            set {
                this.importeFieldSpecified = value;
            }
        }
        
        /// <summary>
        /// Retorna un clon del objeto actual.
        /// </summary>
        public virtual ComprobanteImpuestosTraslado Clone() {
            // Fields hold only decimals, flags and two c_ values, so the copy shares no list with
            // the source.
            return ((ComprobanteImpuestosTraslado)(this.MemberwiseClone()));
        }
    }
}

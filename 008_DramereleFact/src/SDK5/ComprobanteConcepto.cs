/*
 * Models one document line and its nested parts as plain XmlSerializer data classes. A concept
 * owns its transfer and withholding taxes, a third-party record, customs and property-account
 * lists, an extension holder for raw XML, and sub-part lines, and each sub-part has its own
 * customs list. No member computes or checks anything: every property stores what it is given, and
 * totals such as Importe are left to the caller. Optional value members are paired with an
 * XmlIgnore'd ...Specified flag that decides whether they are written. Every Clone here is a
 * MemberwiseClone, a shallow copy that shares nested objects and lists with the source.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Web.Services;
using System.Xml;
using System.Xml.Serialization;

namespace Dramerel.eFact.SDK5 {
    
    
    /// <summary>
    /// A new concept holds three empty lists and three fresh child objects, so callers can add
    /// customs entries or taxes without a null check. If a setter is given null, the serializer
    /// leaves that member out.
    /// </summary>
    [DebuggerStepThrough()]
    public class ComprobanteConcepto {
        
        /// <summary>
        /// The constructor makes this non-null, so a new concept serializes an Impuestos element
        /// even with no taxes in it, until Impuestos is set to null.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private ComprobanteConceptoImpuestos impuestosField;
        
        /// <summary>
        /// The constructor also creates this object. XmlSerializer writes any non-null object even
        /// when all its members are null, so set ACuentaTerceros to null for a line with no third
        /// party.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private ComprobanteConceptoACuentaTerceros aCuentaTercerosField;
        
        /// <summary>
        /// These entries belong to the concept itself. Each Parte keeps its own list, of a
        /// different element type.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private List<ComprobanteConceptoInformacionAduanera> informacionAduaneraField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private List<ComprobanteConceptoCuentaPredial> cuentaPredialField;
        
        /// <summary>
        /// Created empty by the constructor; its Any list collects the raw extension elements for
        /// this line only, apart from the document-level complement.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private ComprobanteConceptoComplementoConcepto complementoConceptoField;
        
        /// <summary>
        /// Sub-lines of this concept; the list starts empty and is never filled here.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private List<ComprobanteConceptoParte> parteField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_ClaveProdServ claveProdServField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string noIdentificacionField;
        
        /// <summary>
        /// Plain decimal with no Specified flag, so it is always serialized, 0 included when never
        /// assigned.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal cantidadField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_ClaveUnidad claveUnidadField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string unidadField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string descripcionField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal valorUnitarioField;
        
        /// <summary>
        /// Stored as given; nothing here derives it from Cantidad and ValorUnitario. For example,
        /// Cantidad 3 and ValorUnitario 10.50 yield no Importe on their own; the caller must set
        /// 31.50.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal importeField;
        
        /// <summary>
        /// Written only when DescuentoSpecified is true. Descuento = 5 with the flag left false
        /// puts no Descuento in the output.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal descuentoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private bool descuentoFieldSpecified;
        
        /// <summary>
        /// No Specified flag goes with this member, unlike Descuento, so no flag switches it on or
        /// off.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_ObjetoImp objetoImpField;

        /// <summary>
        /// Lists and child objects are allocated before any setter runs. The strings stay null, and
        /// are left out of the output, until they are assigned.
        /// </summary>
        public ComprobanteConcepto() {
            this.parteField = new List<ComprobanteConceptoParte>();
            this.complementoConceptoField = new ComprobanteConceptoComplementoConcepto();
            this.cuentaPredialField = new List<ComprobanteConceptoCuentaPredial>();
            this.informacionAduaneraField = new List<ComprobanteConceptoInformacionAduanera>();
            this.aCuentaTercerosField = new ComprobanteConceptoACuentaTerceros();
            this.impuestosField = new ComprobanteConceptoImpuestos();
        }
        
        /// <summary>
        /// The getter returns the live object, so edits through it change this concept; the setter
        /// swaps the reference without copying.
        /// </summary>
        public ComprobanteConceptoImpuestos Impuestos {
            get {
                return this.impuestosField;
            }
            set {
                this.impuestosField = value;
            }
        }
        
        public ComprobanteConceptoACuentaTerceros ACuentaTerceros {
            get {
                return this.aCuentaTercerosField;
            }
            set {
                this.aCuentaTercerosField = value;
            }
        }
        
        /// <summary>
        /// Returns the list itself; callers add entries straight to it, since this class has no add
        /// method.
        /// </summary>
        public List<ComprobanteConceptoInformacionAduanera> InformacionAduanera {
            get {
                return this.informacionAduaneraField;
            }
            set {
                this.informacionAduaneraField = value;
            }
        }
        
        public List<ComprobanteConceptoCuentaPredial> CuentaPredial {
            get {
                return this.cuentaPredialField;
            }
            set {
                this.cuentaPredialField = value;
            }
        }
        
        public ComprobanteConceptoComplementoConcepto ComplementoConcepto {
            get {
                return this.complementoConceptoField;
            }
            set {
                this.complementoConceptoField = value;
            }
        }
        
        public List<ComprobanteConceptoParte> Parte {
            get {
                return this.parteField;
            }
            set {
                this.parteField = value;
            }
        }
        
        public c_ClaveProdServ ClaveProdServ {
            get {
                return this.claveProdServField;
            }
            set {
                this.claveProdServField = value;
            }
        }
        
        public string NoIdentificacion {
            get {
                return this.noIdentificacionField;
            }
            set {
                this.noIdentificacionField = value;
            }
        }
        
        public decimal Cantidad {
            get {
                return this.cantidadField;
            }
            set {
                this.cantidadField = value;
            }
        }
        
        public c_ClaveUnidad ClaveUnidad {
            get {
                return this.claveUnidadField;
            }
            set {
                this.claveUnidadField = value;
            }
        }
        
        public string Unidad {
            get {
                return this.unidadField;
            }
            set {
                this.unidadField = value;
            }
        }
        
        public string Descripcion {
            get {
                return this.descripcionField;
            }
            set {
                this.descripcionField = value;
            }
        }
        
        public decimal ValorUnitario {
            get {
                return this.valorUnitarioField;
            }
            set {
                this.valorUnitarioField = value;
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
        /// Setting a nonzero value alone is not enough to emit it; DescuentoSpecified must be set
        /// too.
        /// </summary>
        public decimal Descuento {
            get {
                return this.descuentoField;
            }
            set {
                this.descuentoField = value;
            }
        }
        
        /// <summary>
        /// XmlIgnore keeps the flag out of the XML. XmlSerializer finds it by its name, the member
        /// name plus Specified, and when reading it sets the flag true if Descuento was present.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DescuentoSpecified {
            get {
                return this.descuentoFieldSpecified;
            }
            set {
                this.descuentoFieldSpecified = value;
            }
        }
        
        public c_ObjetoImp ObjetoImp {
            get {
                return this.objetoImpField;
            }
            set {
                this.objetoImpField = value;
            }
        }
        
        /// <summary>
        /// Retorna un clon del objeto actual.
        /// </summary>
        public virtual ComprobanteConcepto Clone() {
            // Shallow copy: the clone shares Impuestos, ACuentaTerceros, ComplementoConcepto and
            // all three lists with the source, so clone.Impuestos.Traslados.Add(t) also changes
            // the original. Only the field values themselves are copied per instance.
            return ((ComprobanteConcepto)(this.MemberwiseClone()));
        }
    }
    
    /// <summary>
    /// Per-concept tax holder; both lists start empty in the constructor, transfers being written
    /// before withholdings.
    /// </summary>
    [DebuggerStepThrough()]
    public class ComprobanteConceptoImpuestos {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private List<ComprobanteConceptoImpuestosTraslado> trasladosField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private List<ComprobanteConceptoImpuestosRetencion> retencionesField;
        
        public ComprobanteConceptoImpuestos() {
            this.retencionesField = new List<ComprobanteConceptoImpuestosRetencion>();
            this.trasladosField = new List<ComprobanteConceptoImpuestosTraslado>();
        }
        
        /// <summary>
        /// XmlArray and XmlArrayItem write the list as a Traslados wrapper with one Traslado
        /// element per entry. Order 0 puts it before Retenciones. Because IsNullable is false, a
        /// null entry is not written as a nil element.
        /// </summary>
        [System.Xml.Serialization.XmlArrayAttribute(Order=0)]
        [System.Xml.Serialization.XmlArrayItemAttribute("Traslado", IsNullable=false)]
        public List<ComprobanteConceptoImpuestosTraslado> Traslados {
            get {
                return this.trasladosField;
            }
            set {
                this.trasladosField = value;
            }
        }
        
        /// <summary>
        /// Order 1 keeps withholdings after transfers at this level; ComprobanteImpuestos uses the
        /// opposite order for the document totals.
        /// </summary>
        [System.Xml.Serialization.XmlArrayAttribute(Order=1)]
        [System.Xml.Serialization.XmlArrayItemAttribute("Retencion", IsNullable=false)]
        public List<ComprobanteConceptoImpuestosRetencion> Retenciones {
            get {
                return this.retencionesField;
            }
            set {
                this.retencionesField = value;
            }
        }
        
        /// <summary>
        /// Retorna un clon del objeto actual.
        /// </summary>
        public virtual ComprobanteConceptoImpuestos Clone() {
            // The clone and the source share both lists, so adding a tax to one adds it to the
            // other.
            return ((ComprobanteConceptoImpuestos)(this.MemberwiseClone()));
        }
    }
    
    /// <summary>
    /// Base, Impuesto and TipoFactor are always written. TasaOCuota and Importe are written only
    /// when their flags are set, so a transfer may carry just the first three.
    /// </summary>
    [DebuggerStepThrough()]
    public class ComprobanteConceptoImpuestosTraslado {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal baseField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_Impuesto impuestoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_TipoFactor tipoFactorField;
        
        /// <summary>
        /// Held as given; nothing multiplies it by Base. For example, Base 100 with TasaOCuota 0.16
        /// still needs Importe 16 set by the caller, and ImporteSpecified true for Importe to
        /// appear.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal tasaOCuotaField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private bool tasaOCuotaFieldSpecified;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal importeField;
        
        /// <summary>
        /// Defaults to false, like tasaOCuotaFieldSpecified, so a freshly built transfer writes
        /// neither value until the flags are turned on.
        /// </summary>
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
        
        /// <summary>
        /// Setting TasaOCuota alone does not serialize it; this flag must also be true.
        /// </summary>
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
        public virtual ComprobanteConceptoImpuestosTraslado Clone() {
            return ((ComprobanteConceptoImpuestosTraslado)(this.MemberwiseClone()));
        }
    }
    
    /// <summary>
    /// Unlike the transfer class, this has no Specified flags. TasaOCuota and Importe are always
    /// written, and show 0 when never assigned.
    /// </summary>
    [DebuggerStepThrough()]
    public class ComprobanteConceptoImpuestosRetencion {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal baseField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_Impuesto impuestoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_TipoFactor tipoFactorField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal tasaOCuotaField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal importeField;
        
        /// <summary>
        /// Stored as given; nothing here ties Importe to Base times TasaOCuota.
        /// </summary>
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
        public virtual ComprobanteConceptoImpuestosRetencion Clone() {
            return ((ComprobanteConceptoImpuestosRetencion)(this.MemberwiseClone()));
        }
    }
    
    /// <summary>
    /// Three strings and one c_RegimenFiscal value, all stored without checks; a null string is
    /// left out of the output.
    /// </summary>
    [DebuggerStepThrough()]
    public class ComprobanteConceptoACuentaTerceros {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string rfcACuentaTercerosField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string nombreACuentaTercerosField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_RegimenFiscal regimenFiscalACuentaTercerosField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string domicilioFiscalACuentaTercerosField;
        
        public string RfcACuentaTerceros {
            get {
                return this.rfcACuentaTercerosField;
            }
            set {
                this.rfcACuentaTercerosField = value;
            }
        }
        
        public string NombreACuentaTerceros {
            get {
                return this.nombreACuentaTercerosField;
            }
            set {
                this.nombreACuentaTercerosField = value;
            }
        }
        
        public c_RegimenFiscal RegimenFiscalACuentaTerceros {
            get {
                return this.regimenFiscalACuentaTercerosField;
            }
            set {
                this.regimenFiscalACuentaTercerosField = value;
            }
        }
        
        public string DomicilioFiscalACuentaTerceros {
            get {
                return this.domicilioFiscalACuentaTercerosField;
            }
            set {
                this.domicilioFiscalACuentaTercerosField = value;
            }
        }
        
        /// <summary>
        /// Retorna un clon del objeto actual.
        /// </summary>
        public virtual ComprobanteConceptoACuentaTerceros Clone() {
            return ((ComprobanteConceptoACuentaTerceros)(this.MemberwiseClone()));
        }
    }
    
    /// <summary>
    /// One customs record of the concept; a null NumeroPedimento is omitted when serialized,
    /// leaving an empty element.
    /// </summary>
    [DebuggerStepThrough()]
    public class ComprobanteConceptoInformacionAduanera {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string numeroPedimentoField;
        
        public string NumeroPedimento {
            get {
                return this.numeroPedimentoField;
            }
            set {
                this.numeroPedimentoField = value;
            }
        }
        
        /// <summary>
        /// Retorna un clon del objeto actual.
        /// </summary>
        public virtual ComprobanteConceptoInformacionAduanera Clone() {
            return ((ComprobanteConceptoInformacionAduanera)(this.MemberwiseClone()));
        }
    }
    
    /// <summary>
    /// An element of ComprobanteConcepto.CuentaPredial; Numero is stored without validation.
    /// </summary>
    [DebuggerStepThrough()]
    public class ComprobanteConceptoCuentaPredial {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string numeroField;
        
        public string Numero {
            get {
                return this.numeroField;
            }
            set {
                this.numeroField = value;
            }
        }
        
        /// <summary>
        /// Retorna un clon del objeto actual.
        /// </summary>
        public virtual ComprobanteConceptoCuentaPredial Clone() {
            return ((ComprobanteConceptoCuentaPredial)(this.MemberwiseClone()));
        }
    }
    
    /// <summary>
    /// Same any-element pattern as the document-level complement: unmapped child elements of this
    /// node are captured in Any and written back in list order.
    /// </summary>
    [DebuggerStepThrough()]
    public class ComprobanteConceptoComplementoConcepto {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private List<XmlElement> anyField;
        
        public ComprobanteConceptoComplementoConcepto() {
            this.anyField = new List<XmlElement>();
        }
        
        [System.Xml.Serialization.XmlAnyElementAttribute(Order=0)]
        public List<XmlElement> Any {
            get {
                return this.anyField;
            }
            set {
                this.anyField = value;
            }
        }
        
        /// <summary>
        /// Retorna un clon del objeto actual.
        /// </summary>
        public virtual ComprobanteConceptoComplementoConcepto Clone() {
            // The copy shares the Any list, so clone and source see the same elements.
            return ((ComprobanteConceptoComplementoConcepto)(this.MemberwiseClone()));
        }
    }
    
    /// <summary>
    /// A sub-line of a concept with its own customs list. Unlike the concept, ValorUnitario and
    /// Importe are optional through Specified flags, while Cantidad has none and is always written.
    /// </summary>
    [DebuggerStepThrough()]
    public class ComprobanteConceptoParte {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private List<ComprobanteConceptoParteInformacionAduanera> informacionAduaneraField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_ClaveProdServ claveProdServField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string noIdentificacionField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal cantidadField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string unidadField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string descripcionField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal valorUnitarioField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private bool valorUnitarioFieldSpecified;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal importeField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private bool importeFieldSpecified;
        
        /// <summary>
        /// Only the customs list is created here; a Parte has no tax or third-party child to set
        /// up.
        /// </summary>
        public ComprobanteConceptoParte() {
            this.informacionAduaneraField = new List<ComprobanteConceptoParteInformacionAduanera>();
        }
        
        public List<ComprobanteConceptoParteInformacionAduanera> InformacionAduanera {
            get {
                return this.informacionAduaneraField;
            }
            set {
                this.informacionAduaneraField = value;
            }
        }
        
        public c_ClaveProdServ ClaveProdServ {
            get {
                return this.claveProdServField;
            }
            set {
                this.claveProdServField = value;
            }
        }
        
        public string NoIdentificacion {
            get {
                return this.noIdentificacionField;
            }
            set {
                this.noIdentificacionField = value;
            }
        }
        
        public decimal Cantidad {
            get {
                return this.cantidadField;
            }
            set {
                this.cantidadField = value;
            }
        }
        
        public string Unidad {
            get {
                return this.unidadField;
            }
            set {
                this.unidadField = value;
            }
        }
        
        public string Descripcion {
            get {
                return this.descripcionField;
            }
            set {
                this.descripcionField = value;
            }
        }
        
        /// <summary>
        /// Not combined with Cantidad: Cantidad 2 and ValorUnitario 4.25 give no Importe. The
        /// caller sets 8.50 and ImporteSpecified true, and also ValorUnitarioSpecified for the unit
        /// value to be written.
        /// </summary>
        public decimal ValorUnitario {
            get {
                return this.valorUnitarioField;
            }
            set {
                this.valorUnitarioField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorUnitarioSpecified {
            get {
                return this.valorUnitarioFieldSpecified;
            }
            set {
                this.valorUnitarioFieldSpecified = value;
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
        public virtual ComprobanteConceptoParte Clone() {
            // The clone shares the InformacionAduanera list with the source.
            return ((ComprobanteConceptoParte)(this.MemberwiseClone()));
        }
    }
    
    /// <summary>
    /// Same shape as ComprobanteConceptoInformacionAduanera but a separate type, so entries of one
    /// list cannot be added to the other.
    /// </summary>
    [DebuggerStepThrough()]
    public class ComprobanteConceptoParteInformacionAduanera {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string numeroPedimentoField;
        
        public string NumeroPedimento {
            get {
                return this.numeroPedimentoField;
            }
            set {
                this.numeroPedimentoField = value;
            }
        }
        
        /// <summary>
        /// Retorna un clon del objeto actual.
        /// </summary>
        public virtual ComprobanteConceptoParteInformacionAduanera Clone() {
            // Only a string reference is copied, so the copy is independent once either one is
            // given a new value.
            return ((ComprobanteConceptoParteInformacionAduanera)(this.MemberwiseClone()));
        }
    }
}

namespace Dramerel.eFact.SDK.Retenciones {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/premios")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/premios", IsNullable=false)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
    [System.Runtime.InteropServices.ComVisible(true)]
    [System.Runtime.InteropServices.Guid("1958FE77-B7B5-49B4-A498-A026D144F2E4")]
    public class Premios {
        
        private static System.Xml.Serialization.XmlSerializer _Serializer;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string versionField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private C_EntidadesFederativas entidadFederativaField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal montTotPagoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal montTotPagoGravField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal montTotPagoExentField;

        public void SetEntidadFederativa(string entidadFederativa) {
            if (entidadFederativa.Equals("01", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item01;
            }
            else if (entidadFederativa.Equals("02", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item02;
            }
            else if (entidadFederativa.Equals("03", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item03;
            }
            else if (entidadFederativa.Equals("04", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item04;
            }
            else if (entidadFederativa.Equals("05", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item05;
            }
            else if (entidadFederativa.Equals("06", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item06;
            }
            else if (entidadFederativa.Equals("07", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item07;
            }
            else if (entidadFederativa.Equals("08", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item08;
            }
            else if (entidadFederativa.Equals("09", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item09;
            }
            else if (entidadFederativa.Equals("10", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item10;
            }
            else if (entidadFederativa.Equals("11", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item11;
            }
            else if (entidadFederativa.Equals("12", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item12;
            }
            else if (entidadFederativa.Equals("13", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item13;
            }
            else if (entidadFederativa.Equals("14", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item14;
            }
            else if (entidadFederativa.Equals("15", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item15;
            }
            else if (entidadFederativa.Equals("16", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item16;
            }
            else if (entidadFederativa.Equals("17", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item17;
            }
            else if (entidadFederativa.Equals("18", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item18;
            }
            else if (entidadFederativa.Equals("19", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item19;
            }
            else if (entidadFederativa.Equals("20", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item20;
            }
            else if (entidadFederativa.Equals("21", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item21;
            }
            else if (entidadFederativa.Equals("22", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item22;
            }
            else if (entidadFederativa.Equals("23", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item23;
            }
            else if (entidadFederativa.Equals("24", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item24;
            }
            else if (entidadFederativa.Equals("25", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item25;
            }
            else if (entidadFederativa.Equals("26", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item26;
            }
            else if (entidadFederativa.Equals("27", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item27;
            }
            else if (entidadFederativa.Equals("28", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item28;
            }
            else if (entidadFederativa.Equals("29", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item29;
            }
            else if (entidadFederativa.Equals("30", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item30;
            }
            else if (entidadFederativa.Equals("31", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item31;
            }
            else if (entidadFederativa.Equals("32", System.StringComparison.InvariantCultureIgnoreCase)) {
                entidadFederativaField = C_EntidadesFederativas.Item32;
            }
            else {
                entidadFederativaField = C_EntidadesFederativas.Item19;
            }
        }

        private static System.Xml.Serialization.XmlSerializer Serializer {
            get {
                if ((_Serializer == null)) {
                    _Serializer = new System.Xml.Serialization.XmlSerializer(typeof(Premios));
                }
                return _Serializer;
            }
        }
        #region Serialize/Deserialize
        /// <summary>
        /// Serializes current Premios object into an XML document
        /// </summary>
        /// <returns>string XML value</returns>
        public virtual string Serialize() {
            System.Xml.Serialization.XmlSerializerNamespaces ns = new System.Xml.Serialization.XmlSerializerNamespaces();
            ns.Add("premios", "http://www.sat.gob.mx/esquemas/retencionpago/1/premios");

            XmlHelper _XmlHelper = new XmlHelper();
            return _XmlHelper.serialize(this, Serializer, ns);
        }


        #endregion
        
        public Premios() {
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
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="EntidadFederativa")]
        public C_EntidadesFederativas EntidadFederativa {
            get {
                return this.entidadFederativaField;
            }
            set {
                this.entidadFederativaField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="MontTotPago")]
        public decimal MontTotPago {
            get {
                return this.montTotPagoField;
            }
            set {
                this.montTotPagoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="MontTotPagoGrav")]
        public decimal MontTotPagoGrav {
            get {
                return this.montTotPagoGravField;
            }
            set {
                this.montTotPagoGravField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="MontTotPagoExent")]
        public decimal MontTotPagoExent {
            get {
                return this.montTotPagoExentField;
            }
            set {
                this.montTotPagoExentField = value;
            }
        }
    }
}

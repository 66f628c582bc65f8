namespace Dramerel.eFact.SDK.Retenciones
{
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros", IsNullable=false)]
    [System.Runtime.InteropServices.ComVisibleAttribute(true)]
    [System.Runtime.InteropServices.GuidAttribute("EF8C315E-6B75-42F5-8C23-A4B5B1D9CDB4")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
    [System.ComponentModel.DesignerCategory("code")]
    public class Pagosaextranjeros
    {

        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        private PagosaextranjerosNoBeneficiario noBeneficiarioField;

        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        private PagosaextranjerosBeneficiario beneficiarioField;

        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        private string versionField;

        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        private PagosaextranjerosEsBenefEfectDelCobro esBenefEfectDelCobroField;

        private PagosaextranjerosNoBeneficiario noBeneficiarioInicial;

        private PagosaextranjerosBeneficiario beneficiarioInicial;

        private static System.Xml.Serialization.XmlSerializer serializer;

        private static System.Xml.Serialization.XmlSerializer Serializer
        {
            get
            {
                if (serializer == null)
                    serializer = new System.Xml.Serialization.XmlSerializer(typeof(Pagosaextranjeros));
                return serializer;
            }
        }

        public virtual string Serialize()
        {
            var _Serializer = new System.Xml.Serialization.XmlSerializerNamespaces();
            _Serializer.Add("pagosaextranjeros", "http://www.sat.gob.mx/esquemas/retencionpago/1/pagosaextranjeros");
            XmlHelper helper = new XmlHelper();
            return helper.serialize(this, Serializer, _Serializer);
        }

        public Pagosaextranjeros()
        {
            this.beneficiarioField = new PagosaextranjerosBeneficiario();
            this.noBeneficiarioField = new PagosaextranjerosNoBeneficiario();
            this.noBeneficiarioInicial = this.noBeneficiarioField;
            this.beneficiarioInicial = this.beneficiarioField;
            this.versionField = "1.0";
        }

        [System.Xml.Serialization.XmlElementAttribute("NoBeneficiario")]
        public PagosaextranjerosNoBeneficiario NoBeneficiario
        {
            get
            {
                return this.noBeneficiarioField;
            }
            set
            {
                this.noBeneficiarioField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("Beneficiario")]
        public PagosaextranjerosBeneficiario Beneficiario
        {
            get
            {
                return this.beneficiarioField;
            }
            set
            {
                this.beneficiarioField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="Version")]
        public string Version
        {
            get
            {
                return this.versionField;
            }
            set
            {
                this.versionField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="EsBenefEfectDelCobro")]
        public PagosaextranjerosEsBenefEfectDelCobro EsBenefEfectDelCobro
        {
            get
            {
                return this.esBenefEfectDelCobroField;
            }
            set
            {
                this.esBenefEfectDelCobroField = value;
            }
        }

        public void SetBeneficiarioPago(string beneficiarioPago)
        {
            if (beneficiarioPago.Equals("SI", System.StringComparison.InvariantCultureIgnoreCase))
                EsBenefEfectDelCobro = PagosaextranjerosEsBenefEfectDelCobro.SI;
            else if (beneficiarioPago.Equals("NO", System.StringComparison.InvariantCultureIgnoreCase))
                EsBenefEfectDelCobro = PagosaextranjerosEsBenefEfectDelCobro.NO;
            else
                EsBenefEfectDelCobro = PagosaextranjerosEsBenefEfectDelCobro.SI;
        }
        public void AgregarResidenteExtranjero(PagosaextranjerosNoBeneficiario residenteExtranjero) { 
            NoBeneficiario = residenteExtranjero;
            if (Beneficiario == beneficiarioInicial)
                Beneficiario = null;
        }

        public void AgregarResidenteMexico(PagosaextranjerosBeneficiario residenteMexico)
        {
            Beneficiario = residenteMexico;
            if (NoBeneficiario == noBeneficiarioInicial)
                NoBeneficiario = null;
        }
    }
}

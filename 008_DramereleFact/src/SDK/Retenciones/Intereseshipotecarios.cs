namespace Dramerel.eFact.SDK.Retenciones
{
    using System.Xml.Serialization;
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, Namespace = "http://www.sat.gob.mx/esquemas/retencionpago/1/intereseshipotecarios")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "http://www.sat.gob.mx/esquemas/retencionpago/1/intereseshipotecarios", IsNullable = false)]
    [System.Runtime.InteropServices.GuidAttribute("F8B01978-E8ED-4E62-AF8C-C72D56C3A72C")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
    [System.Runtime.InteropServices.ComVisibleAttribute(true)]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class Intereseshipotecarios
    {
        
        private static System.Xml.Serialization.XmlSerializer _Serializer;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string versionField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private IntereseshipotecariosCreditoDeInstFinanc creditoDeInstFinancField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal saldoInsolutoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> propDeducDelCreditField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montTotIntNominalesDevField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montTotIntNominalesDevYPagField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montTotIntRealPagDeducField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string numContratoField;
        
        private static System.Xml.Serialization.XmlSerializer Serializer
        {
            get
            {
                if ((_Serializer == null))
                {
                    _Serializer = new System.Xml.Serialization.XmlSerializer(typeof(Intereseshipotecarios));
                }
                return _Serializer;
            }
        }
        
        public virtual string Serialize()
        {
            System.Xml.Serialization.XmlSerializerNamespaces namespaces = 
                new System.Xml.Serialization.XmlSerializerNamespaces();
            namespaces.Add("intereseshipotecarios", "http://www.sat.gob.mx/esquemas/retencionpago/1/intereseshipotecarios");
                       
            XmlHelper helper = new XmlHelper();
            return helper.serialize(this, Serializer, namespaces);
        }

        public Intereseshipotecarios() 
        {
            this.versionField = "1.0";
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
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="CreditoDeInstFinanc")]
        public IntereseshipotecariosCreditoDeInstFinanc CreditoDeInstFinanc
        {
            get
            {
                return this.creditoDeInstFinancField;
            }
            set
            {
                this.creditoDeInstFinancField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="SaldoInsoluto")]
        public decimal SaldoInsoluto
        {
            get
            {
                return this.saldoInsolutoField;
            }
            set
            {
                this.saldoInsolutoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="PropDeducDelCredit")]
        public decimal PropDeducDelCredit
        {
            get
            {
                if ((this.propDeducDelCreditField.HasValue == true))
                {
                    return this.propDeducDelCreditField.Value;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                this.propDeducDelCreditField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PropDeducDelCreditSpecified
        {
            get
            {
                return this.propDeducDelCreditField.HasValue;
            }
            set
            {
                if ((value == false))
                {
                    this.propDeducDelCreditField = null;
                }
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="MontTotIntNominalesDev")]
        public decimal MontTotIntNominalesDev
        {
            get
            {
                if ((this.montTotIntNominalesDevField.HasValue == true))
                {
                    return this.montTotIntNominalesDevField.Value;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                this.montTotIntNominalesDevField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontTotIntNominalesDevSpecified
        {
            get
            {
                return this.montTotIntNominalesDevField.HasValue;
            }
            set
            {
                if ((value == false))
                {
                    this.montTotIntNominalesDevField = null;
                }
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="MontTotIntNominalesDevYPag")]
        public decimal MontTotIntNominalesDevYPag
        {
            get
            {
                if ((this.montTotIntNominalesDevYPagField.HasValue == true))
                {
                    return this.montTotIntNominalesDevYPagField.Value;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                this.montTotIntNominalesDevYPagField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontTotIntNominalesDevYPagSpecified
        {
            get
            {
                return this.montTotIntNominalesDevYPagField.HasValue;
            }
            set
            {
                if ((value == false))
                {
                    this.montTotIntNominalesDevYPagField = null;
                }
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="MontTotIntRealPagDeduc")]
        public decimal MontTotIntRealPagDeduc
        {
            get
            {
                if ((this.montTotIntRealPagDeducField.HasValue == true))
                {
                    return this.montTotIntRealPagDeducField.Value;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                this.montTotIntRealPagDeducField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontTotIntRealPagDeducSpecified
        {
            get
            {
                return this.montTotIntRealPagDeducField.HasValue;
            }
            set
            {
                if ((value == false))
                {
                    this.montTotIntRealPagDeducField = null;
                }
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="NumContrato")]
        public string NumContrato
        {
            get
            {
                return this.numContratoField;
            }
            set
            {
                this.numContratoField = value;
            }
        }

        public void SetCreditoInstitucionFinanciera(string creditoInstitucionFinanciera)
        {
            if (creditoInstitucionFinanciera.Equals("SI", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.CreditoDeInstFinanc = IntereseshipotecariosCreditoDeInstFinanc.SI;
            } else if (creditoInstitucionFinanciera.Equals("NO", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.CreditoDeInstFinanc = IntereseshipotecariosCreditoDeInstFinanc.NO;
            } else {
                this.CreditoDeInstFinanc = IntereseshipotecariosCreditoDeInstFinanc.SI;
            }
        }
    }
}

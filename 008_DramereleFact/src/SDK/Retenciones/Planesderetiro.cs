namespace Dramerel.eFact.SDK.Retenciones
{
    using System.Xml.Serialization;
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro")]
    [System.Xml.Serialization.XmlRootAttribute("Planesderetiro", Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro", IsNullable=false)]
    [System.Runtime.InteropServices.GuidAttribute("FA0FFDDA-49D3-49DC-B155-57D66AD705FC")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
    [System.Runtime.InteropServices.ComVisibleAttribute(true)]
    public class Planesderetiro
    {
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string versionField;

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private PlanesderetiroSistemaFinanc sistemaFinancField;

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montTotAportAnioInmAnteriorField;

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal montIntRealesDevengAniooInmAntField;

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private PlanesderetiroHuboRetirosAnioInmAntPer huboRetirosAnioInmAntPerField;

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montTotRetiradoAnioInmAntPerField;

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montTotExentRetiradoAnioInmAntField;

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montTotExedenteAnioInmAntField;

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private PlanesderetiroHuboRetirosAnioInmAnt huboRetirosAnioInmAntField;

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montTotRetiradoAnioInmAntField;

        private static System.Xml.Serialization.XmlSerializer _Serializer;

        public Planesderetiro() 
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

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="SistemaFinanc")]
        public PlanesderetiroSistemaFinanc SistemaFinanc
        {
            get
            {
                return this.sistemaFinancField;
            }
            set
            {
                this.sistemaFinancField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="MontTotAportAnioInmAnterior")]
        public decimal MontTotAportAnioInmAnterior
        {
            get
            {
                if ((this.montTotAportAnioInmAnteriorField.HasValue == true))
                {
                    return this.montTotAportAnioInmAnteriorField.Value;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                this.montTotAportAnioInmAnteriorField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontTotAportAnioInmAnteriorSpecified
        {
            get
            {
                return this.montTotAportAnioInmAnteriorField.HasValue;
            }
            set
            {
                if ((value == false))
                {
                    this.montTotAportAnioInmAnteriorField = null;
                }
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="MontIntRealesDevengAniooInmAnt")]
        public decimal MontIntRealesDevengAniooInmAnt
        {
            get
            {
                return this.montIntRealesDevengAniooInmAntField;
            }
            set
            {
                this.montIntRealesDevengAniooInmAntField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="HuboRetirosAnioInmAntPer")]
        public PlanesderetiroHuboRetirosAnioInmAntPer HuboRetirosAnioInmAntPer
        {
            get
            {
                return this.huboRetirosAnioInmAntPerField;
            }
            set
            {
                this.huboRetirosAnioInmAntPerField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="MontTotRetiradoAnioInmAntPer")]
        public decimal MontTotRetiradoAnioInmAntPer
        {
            get
            {
                if ((this.montTotRetiradoAnioInmAntPerField.HasValue == true))
                {
                    return this.montTotRetiradoAnioInmAntPerField.Value;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                this.montTotRetiradoAnioInmAntPerField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontTotRetiradoAnioInmAntPerSpecified
        {
            get
            {
                return this.montTotRetiradoAnioInmAntPerField.HasValue;
            }
            set
            {
                if ((value == false))
                {
                    this.montTotRetiradoAnioInmAntPerField = null;
                }
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="MontTotExentRetiradoAnioInmAnt")]
        public decimal MontTotExentRetiradoAnioInmAnt
        {
            get
            {
                if ((this.montTotExentRetiradoAnioInmAntField.HasValue == true))
                {
                    return this.montTotExentRetiradoAnioInmAntField.Value;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                this.montTotExentRetiradoAnioInmAntField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontTotExentRetiradoAnioInmAntSpecified
        {
            get
            {
                return this.montTotExentRetiradoAnioInmAntField.HasValue;
            }
            set
            {
                if ((value == false))
                {
                    this.montTotExentRetiradoAnioInmAntField = null;
                }
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="MontTotExedenteAnioInmAnt")]
        public decimal MontTotExedenteAnioInmAnt
        {
            get
            {
                if ((this.montTotExedenteAnioInmAntField.HasValue == true))
                {
                    return this.montTotExedenteAnioInmAntField.Value;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                this.montTotExedenteAnioInmAntField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontTotExedenteAnioInmAntSpecified
        {
            get
            {
                return this.montTotExedenteAnioInmAntField.HasValue;
            }
            set
            {
                if ((value == false))
                {
                    this.montTotExedenteAnioInmAntField = null;
                }
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="HuboRetirosAnioInmAnt")]
        public PlanesderetiroHuboRetirosAnioInmAnt HuboRetirosAnioInmAnt
        {
            get
            {
                return this.huboRetirosAnioInmAntField;
            }
            set
            {
                this.huboRetirosAnioInmAntField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName="MontTotRetiradoAnioInmAnt")]
        public decimal MontTotRetiradoAnioInmAnt
        {
            get
            {
                if ((this.montTotRetiradoAnioInmAntField.HasValue == true))
                {
                    return this.montTotRetiradoAnioInmAntField.Value;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                this.montTotRetiradoAnioInmAntField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontTotRetiradoAnioInmAntSpecified
        {
            get
            {
                return this.montTotRetiradoAnioInmAntField.HasValue;
            }
            set
            {
                if ((value == false))
                {
                    this.montTotRetiradoAnioInmAntField = null;
                }
            }
        }

        private static System.Xml.Serialization.XmlSerializer Serializer
        {
            get
            {
                if ((_Serializer == null))
                {
                    _Serializer = new System.Xml.Serialization.XmlSerializer(typeof(Planesderetiro));
                }
                return _Serializer;
            }
        }
        
        public virtual string Serialize()
        {
            System.Xml.Serialization.XmlSerializerNamespaces namespaces = 
                new System.Xml.Serialization.XmlSerializerNamespaces();
            
            namespaces.Add("Planes", "http://www.sat.gob.mx/esquemas/retencionpago/1/planesderetiro");
            
            XmlHelper helper = new XmlHelper();
            return helper.serialize(this, Serializer, namespaces);
        }

        public void SetSistemaFinanciero(string sistemaFinanciero)
        {
            if (sistemaFinanciero.Equals("SI", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.SistemaFinanc = PlanesderetiroSistemaFinanc.SI;
            } else if (sistemaFinanciero.Equals("NO", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.SistemaFinanc = PlanesderetiroSistemaFinanc.NO;
            } else {
                this.SistemaFinanc = PlanesderetiroSistemaFinanc.SI;
            }
        }

        public void SetHuboRetirosPermanencia(string retirosPermanencia)
        {
            if (retirosPermanencia.Equals("SI", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.HuboRetirosAnioInmAntPer = PlanesderetiroHuboRetirosAnioInmAntPer.SI;
            } else if (retirosPermanencia.Equals("NO", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.HuboRetirosAnioInmAntPer = PlanesderetiroHuboRetirosAnioInmAntPer.NO;
            } else {
                this.HuboRetirosAnioInmAntPer = PlanesderetiroHuboRetirosAnioInmAntPer.SI;
            }
        }
        public void SetHuboRetirosInmediatoAnterior(string retirosInmediato)
        {
            if (retirosInmediato.Equals("SI", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.HuboRetirosAnioInmAnt = PlanesderetiroHuboRetirosAnioInmAnt.SI;
            } else if (retirosInmediato.Equals("NO", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.HuboRetirosAnioInmAnt = PlanesderetiroHuboRetirosAnioInmAnt.NO;
            } else {
                this.HuboRetirosAnioInmAnt = PlanesderetiroHuboRetirosAnioInmAnt.SI;
            }
        }
    }
}

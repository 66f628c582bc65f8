namespace Dramerel.eFact.SDK.Retenciones
{
    using System.Xml.Serialization;
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.sat.gob.mx/esquemas/retencionpago/1/dividendos")]
    [System.Xml.Serialization.XmlRootAttribute("DividendosDividOUtil")]
    [System.Runtime.InteropServices.GuidAttribute("3E795FE5-FFC7-4E75-973A-A82D780E5FF9")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
    [System.Runtime.InteropServices.ComVisibleAttribute(true)]
    public class DividendosDividOUtil
    {
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private C_TipoDividendoOUtilidadDistribuida cveTipDivOUtilField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal montISRAcredRetMexicoField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private decimal montISRAcredRetExtranjeroField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montRetExtDivExtField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private DividendosDividOUtilTipoSocDistrDiv tipoSocDistrDivField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montISRAcredNalField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montDivAcumNalField;

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> montDivAcumExtField;

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName = "CveTipDivOUtil")]
        public C_TipoDividendoOUtilidadDistribuida CveTipDivOUtil
        {
            get
            {
                return this.cveTipDivOUtilField;
            }
            set
            {
                this.cveTipDivOUtilField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName = "MontISRAcredRetMexico")]
        public decimal MontISRAcredRetMexico
        {
            get
            {
                return this.montISRAcredRetMexicoField;
            }
            set
            {
                this.montISRAcredRetMexicoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName = "MontISRAcredRetExtranjero")]
        public decimal MontISRAcredRetExtranjero
        {
            get
            {
                return this.montISRAcredRetExtranjeroField;
            }
            set
            {
                this.montISRAcredRetExtranjeroField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName = "MontRetExtDivExt")]
        public decimal MontRetExtDivExt
        {
            get
            {
                if ((this.montRetExtDivExtField.HasValue == true))
                {
                    return this.montRetExtDivExtField.Value;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                this.montRetExtDivExtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontRetExtDivExtSpecified
        {
            get
            {
                return this.montRetExtDivExtField.HasValue;
            }
            set
            {
                if ((value == false))
                {
                    this.montRetExtDivExtField = null;
                }
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName = "TipoSocDistrDiv")]
        public DividendosDividOUtilTipoSocDistrDiv TipoSocDistrDiv
        {
            get
            {
                return this.tipoSocDistrDivField;
            }
            set
            {
                this.tipoSocDistrDivField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName = "MontISRAcredNal")]
        public decimal MontISRAcredNal
        {
            get
            {
                if ((this.montISRAcredNalField.HasValue == true))
                {
                    return this.montISRAcredNalField.Value;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                this.montISRAcredNalField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontISRAcredNalSpecified
        {
            get
            {
                return this.montISRAcredNalField.HasValue;
            }
            set
            {
                if ((value == false))
                {
                    this.montISRAcredNalField = null;
                }
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName = "MontDivAcumNal")]
        public decimal MontDivAcumNal
        {
            get
            {
                if ((this.montDivAcumNalField.HasValue == true))
                {
                    return this.montDivAcumNalField.Value;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                this.montDivAcumNalField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontDivAcumNalSpecified
        {
            get
            {
                return this.montDivAcumNalField.HasValue;
            }
            set
            {
                if ((value == false))
                {
                    this.montDivAcumNalField = null;
                }
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName = "MontDivAcumExt")]
        public decimal MontDivAcumExt
        {
            get
            {
                if ((this.montDivAcumExtField.HasValue == true))
                {
                    return this.montDivAcumExtField.Value;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                this.montDivAcumExtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MontDivAcumExtSpecified
        {
            get
            {
                return this.montDivAcumExtField.HasValue;
            }
            set
            {
                if ((value == false))
                {
                    this.montDivAcumExtField = null;
                }
            }
        }

        public void SetClaveDividendo(string claveDividendo)
        {
            if (claveDividendo.Equals("01", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.CveTipDivOUtil = C_TipoDividendoOUtilidadDistribuida.Item01;
            } else if (claveDividendo.Equals("02", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.CveTipDivOUtil = C_TipoDividendoOUtilidadDistribuida.Item02;
            } else if (claveDividendo.Equals("03", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.CveTipDivOUtil = C_TipoDividendoOUtilidadDistribuida.Item03;
            } else if (claveDividendo.Equals("04", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.CveTipDivOUtil = C_TipoDividendoOUtilidadDistribuida.Item04;
            } else if (claveDividendo.Equals("05", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.CveTipDivOUtil = C_TipoDividendoOUtilidadDistribuida.Item05;
            } else if (claveDividendo.Equals("06", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.CveTipDivOUtil = C_TipoDividendoOUtilidadDistribuida.Item06;
            } else {
                this.CveTipDivOUtil = C_TipoDividendoOUtilidadDistribuida.Item01;
            }
        }

        public void SetSociedades(string sociedades)
        {
            if (sociedades.Equals("SociedadNacional", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.TipoSocDistrDiv = DividendosDividOUtilTipoSocDistrDiv.SociedadNacional;
            } else if (sociedades.Equals("SociedadExtranjera", System.StringComparison.InvariantCultureIgnoreCase)) {
                this.TipoSocDistrDiv = DividendosDividOUtilTipoSocDistrDiv.SociedadExtranjera;
            } else {
                this.TipoSocDistrDiv = DividendosDividOUtilTipoSocDistrDiv.SociedadNacional;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, Namespace = "http://www.sat.gob.mx/esquemas/retencionpago/1/dividendos")]
    [System.Xml.Serialization.XmlRootAttribute("DividendosRemanente")]
    [System.Runtime.InteropServices.GuidAttribute("14B176CA-3226-4BC1-8F11-8E99312A3127")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
    [System.Runtime.InteropServices.ComVisibleAttribute(true)]
    public class DividendosRemanente
    {
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private System.Nullable<decimal> proporcionRemField;

        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName = "ProporcionRem")]
        public decimal ProporcionRem
        {
            get
            {
                if ((this.proporcionRemField.HasValue == true))
                {
                    return this.proporcionRemField.Value;
                }
                else
                {
                    return 0;
                }
            }
            set
            {
                this.proporcionRemField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ProporcionRemSpecified
        {
            get
            {
                return this.proporcionRemField.HasValue;
            }
            set
            {
                if ((value == false))
                {
                    this.proporcionRemField = null;
                }
            }
        }
    }
}

/*
 * Stores the receiver of a document for XmlSerializer, with no validation and no derived values.
 * Only ResidenciaFiscal is made optional by a Specified flag, and a null string is left out of the
 * output. Clone is a MemberwiseClone that copies all eight fields.
 */
using System.ComponentModel;
using System.Diagnostics;
using System.Web.Services;
using System.Xml.Serialization;

namespace Dramerel.eFact.SDK5 {
    
    
    [DebuggerStepThrough()]
    public class ComprobanteReceptor {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string rfcField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string nombreField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string domicilioFiscalReceptorField;
        
        /// <summary>
        /// Serialized only when ResidenciaFiscalSpecified is true, so setting ResidenciaFiscal
        /// alone leaves it out. Reading XML that contains it sets the flag.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_Pais residenciaFiscalField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private bool residenciaFiscalFieldSpecified;
        
        /// <summary>
        /// Plain string, omitted while null; nothing in this class ties it to ResidenciaFiscal.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string numRegIdTribField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_RegimenFiscal regimenFiscalReceptorField;
        
        /// <summary>
        /// Has no Specified flag, so unlike ResidenciaFiscal no flag decides whether it is written.
        /// </summary>
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_UsoCFDI usoCFDIField;
        
        public string Rfc {
            get {
                return this.rfcField;
            }
            set {
                this.rfcField = value;
            }
        }
        
        public string Nombre {
            get {
                return this.nombreField;
            }
            set {
                this.nombreField = value;
            }
        }
        
        public string DomicilioFiscalReceptor {
            get {
                return this.domicilioFiscalReceptorField;
            }
            set {
                this.domicilioFiscalReceptorField = value;
            }
        }
        
        public c_Pais ResidenciaFiscal {
            get {
                return this.residenciaFiscalField;
            }
            set {
                this.residenciaFiscalField = value;
            }
        }
        
        /// <summary>
        /// XmlIgnore keeps the flag itself out of the XML; it defaults to false for a new receiver.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ResidenciaFiscalSpecified {
            get {
                return this.residenciaFiscalFieldSpecified;
            }
            set {
                this.residenciaFiscalFieldSpecified = value;
            }
        }
        
        public string NumRegIdTrib {
            get {
                return this.numRegIdTribField;
            }
            set {
                this.numRegIdTribField = value;
            }
        }
        
        public c_RegimenFiscal RegimenFiscalReceptor {
            get {
                return this.regimenFiscalReceptorField;
            }
            set {
                this.regimenFiscalReceptorField = value;
            }
        }
        
        public c_UsoCFDI UsoCFDI {
            get {
                return this.usoCFDIField;
            }
            set {
                this.usoCFDIField = value;
            }
        }
        
        /// <summary>
        /// Retorna un clon del objeto actual.
        /// </summary>
        public virtual ComprobanteReceptor Clone() {
            // This class holds no list or nested Comprobante object, so the copy shares none with
            // the source.
            return ((ComprobanteReceptor)(this.MemberwiseClone()));
        }
    }
}

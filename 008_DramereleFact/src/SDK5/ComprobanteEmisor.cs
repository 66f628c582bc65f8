/*
 * Stores the issuer of a document for XmlSerializer as three strings and one c_RegimenFiscal
 * value, with no validation or derived values. No member has a Specified flag, and a null string
 * is left out of the output. Clone copies the four fields. Strings are immutable, so giving a new
 * string to the copy leaves the source as it was.
 */
using System.ComponentModel;
using System.Diagnostics;
using System.Web.Services;
using System.Xml.Serialization;

namespace Dramerel.eFact.SDK5 {
    
    
    [DebuggerStepThrough()]
    public class ComprobanteEmisor {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string rfcField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string nombreField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private c_RegimenFiscal regimenFiscalField;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private string facAtrAdquirenteField;
        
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
        
        public c_RegimenFiscal RegimenFiscal {
            get {
                return this.regimenFiscalField;
            }
            set {
                this.regimenFiscalField = value;
            }
        }
        
        /// <summary>
        /// Held like the other strings: nothing here checks its content, and it is omitted while
        /// null.
        /// </summary>
        public string FacAtrAdquirente {
            get {
                return this.facAtrAdquirenteField;
            }
            set {
                this.facAtrAdquirenteField = value;
            }
        }
        
        /// <summary>
        /// Retorna un clon del objeto actual.
        /// </summary>
        public virtual ComprobanteEmisor Clone() {
            return ((ComprobanteEmisor)(this.MemberwiseClone()));
        }
    }
}

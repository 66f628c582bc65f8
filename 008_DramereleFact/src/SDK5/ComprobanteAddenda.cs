/*
 * Holds raw XML elements for an addenda node. XmlAnyElement makes XmlSerializer put every child
 * element that maps to no other member into Any, and write those elements back out in list order.
 * The constructor starts Any as an empty list. Clone copies only the list reference, so an element
 * added through a clone also shows up in the source.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Web.Services;
using System.Xml;
using System.Xml.Serialization;

namespace Dramerel.eFact.SDK5 {
    
    
    [DebuggerStepThrough()]
    public class ComprobanteAddenda {
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
        private List<XmlElement> anyField;
        
        public ComprobanteAddenda() {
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
        public virtual ComprobanteAddenda Clone() {
            return ((ComprobanteAddenda)(this.MemberwiseClone()));
        }
    }
}

/*
 * Holds the in-memory form of a version 4.0 document, with issuer, receiver, line items, taxes,
 * related documents, global information, complement and addenda all hanging off one root object
 * beside the header amounts and codes. The XML attributes and the Specified flags shape how an
 * XmlSerializer writes it. The class does no validation or totalling of its own, so SubTotal,
 * Descuento and Total stay consistent only if whoever fills them keeps them so.
 */
namespace Dramerel.eFact.SDK5
{
  using System;
  using System.Collections.Generic;
  
  /// <remarks/>
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  public class Comprobante
  {
    /// <summary>
    /// Creates every child object and both lists up front, so callers can set nested values and
    /// append items at once without null checks. Assigning null to one of them later gives up that
    /// guarantee.
    /// </summary>
    public Comprobante()
    {
        this.Addenda = new ComprobanteAddenda();
        this.Complemento = new ComprobanteComplemento();
        this.Impuestos = new ComprobanteImpuestos();
        this.Conceptos = new List<ComprobanteConcepto>();
        this.Receptor = new ComprobanteReceptor();
        this.Emisor = new ComprobanteEmisor();
        this.CfdiRelacionados = new List<ComprobanteCfdiRelacionados>();
        this.InformacionGlobal = new ComprobanteInformacionGlobal();
        this.Version = "4.0";
    }
    
    public c_CodigoPostal LugarExpedicion
    {
        get;
        
        set;
    }
    
    
    /// <remarks/>
    public ComprobanteInformacionGlobal InformacionGlobal {
        get;
        
        set;
    }
    
    /// <remarks/>
    public List<ComprobanteCfdiRelacionados> CfdiRelacionados {
        get;
        
        set;
    }
    
    /// <remarks/>
    public ComprobanteEmisor Emisor {
        get;
        
        set;
    }
    
    /// <remarks/>
    public ComprobanteReceptor Receptor {
        get;
        
        set;
    }
    
    /// <remarks/>
    [System.Xml.Serialization.XmlArrayAttribute()]
    [System.Xml.Serialization.XmlArrayItemAttribute("Concepto", IsNullable=false)]
    public List<ComprobanteConcepto> Conceptos {
        // With XmlSerializer each entry becomes a Concepto element inside a single Conceptos
        // wrapper, rather than repeated Conceptos elements.
        get;
        
        set;
    }
    
    /// <remarks/>
    public ComprobanteImpuestos Impuestos {
        get;
        
        set;
    }
    
    /// <remarks/>
    public ComprobanteComplemento Complemento {
        get;
        
        set;
    }
    
    /// <remarks/>
    public ComprobanteAddenda Addenda {
        get;
        
        set;
    }
    
    public string Version {
        get;
        
        set;
    }
    
    public string Serie {
        get;
        
        set;
    }
    
    public string Folio {
        get;
        
        set;
    }
    
    public System.DateTime Fecha {
        get;
        
        set;
    }
    
    public string Sello {
        get;
        
        set;
    }
    
    public c_FormaPago FormaPago {
        get;
        
        set;
    }
    
    /// <summary>
    /// This auto-property defaults to false, so XmlSerializer leaves FormaPago out until it is set
    /// to true. The same pairing holds for Descuento, TipoCambio and MetodoPago below.
    /// </summary>
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool FormaPagoSpecified {
        get;
        
        set;
    }
    
    public string NoCertificado {
        get;
        
        set;
    }
    
    public string Certificado {
        get;
        
        set;
    }
    
    public string CondicionesDePago {
        get;
        
        set;
    }
    
    public decimal SubTotal {
        get;
        
        set;
    }
    
    public decimal Descuento {
        get;
        
        set;
    }
    
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool DescuentoSpecified {
        get;
        
        set;
    }
    
    public c_Moneda Moneda {
        get;
        
        set;
    }
    
    public decimal TipoCambio {
        get;
        
        set;
    }
    
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool TipoCambioSpecified {
        get;
        
        set;
    }
    
    public decimal Total {
        get;
        
        set;
    }
    
    public c_TipoDeComprobante TipoDeComprobante {
        get;
        
        set;
    }
    
    public c_Exportacion Exportacion {
        get;
        
        set;
    }
    
    public c_MetodoPago MetodoPago {
        get;
        
        set;
    }
    
    [System.Xml.Serialization.XmlIgnoreAttribute()]
    public bool MetodoPagoSpecified {
        get;
        
        set;
    }
    
    public string Confirmacion {
        get;
        
        set;
    }
    
    /// <summary>
    /// This is a shallow copy: the clone shares Emisor, Receptor, the Conceptos and
    /// CfdiRelacionados lists and every other child object with the original, so a nested change
    /// made through one shows through the other.
    /// </summary>
    public virtual Comprobante Clone()
    {
        return (Comprobante)this.MemberwiseClone();
    }
  }
}

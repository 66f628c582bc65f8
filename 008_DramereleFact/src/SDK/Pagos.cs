/*
 * Holds a payment set: a list of PagosPago entries, a PagosTotales object and a version string,
 * each exposed through a plain get/set property.
 */
using System;
using System.Collections.Generic;


namespace Dramerel.eFact.SDK 
{ 
  public class Pagos {
    
    private PagosTotales totalesField;

    private System.Collections.Generic.List<PagosPago> pagoField;

    private string versionField;

    public Pagos() 
    {
        this.versionField = "2.0";

        // The list and totals start non-null, so callers can add entries or set totals right after
        // construction; the setters can still replace them with null.
        this.pagoField = new System.Collections.Generic.List<PagosPago>();
        this.totalesField = new PagosTotales();
        this.totalesField = new PagosTotales();
    }

    public PagosTotales Totales 
    {
        get 
        {
            return this.totalesField;
        }
        set 
        {
            this.totalesField = value;
        }
    }
    
    public System.Collections.Generic.List<PagosPago> Pago
    {
        get
        {
            return this.pagoField;
        }
        set
        {
            this.pagoField = value;
        }
    }
    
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
  }
}

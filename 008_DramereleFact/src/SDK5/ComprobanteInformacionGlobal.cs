/*
 * Holds the period code, month code and year for global information; nothing here checks the year
 * range or that the codes agree.
 */
namespace Dramerel.eFact.SDK5
{
  /// <remarks/>
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  public class ComprobanteInformacionGlobal
  {

    /// <remarks/>
    public c_Periodicidad Periodicidad
    {
        get;
        
        set;
    }
    
    /// <remarks/>
    public c_Meses Meses
    {
        get;
        
        set;
    }
    
    /// <remarks/>
    public short Año
    {
        get;
        
        set;
    }

    /// <summary>
    /// Makes a member-by-member copy of the three values.
    /// </summary>
    public virtual ComprobanteInformacionGlobal Clone()
    {
        return (ComprobanteInformacionGlobal)this.MemberwiseClone();
    }
  }
}

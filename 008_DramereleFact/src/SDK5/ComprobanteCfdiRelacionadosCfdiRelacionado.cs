/*
 * Carries the UUID of one related document. Clone copies it member by member, and since strings
 * are immutable the copy stands alone.
 */
namespace Dramerel.eFact.SDK5
{
  /// <remarks/>
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  public class ComprobanteCfdiRelacionadosCfdiRelacionado
  {
    public string UUID {
        get;
        
        set;
    }
    
    public virtual ComprobanteCfdiRelacionadosCfdiRelacionado Clone()
    {
        return (ComprobanteCfdiRelacionadosCfdiRelacionado)this.MemberwiseClone();
    }
  }
}

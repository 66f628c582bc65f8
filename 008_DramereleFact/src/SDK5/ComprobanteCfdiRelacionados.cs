/*
 * Groups related-document entries under one TipoRelacion code, starting with an empty list so
 * entries can be added right away.
 */
namespace Dramerel.eFact.SDK5
{
  using System.Collections.Generic;
  
  /// <remarks/>
  [System.Diagnostics.DebuggerStepThroughAttribute()]
  public class ComprobanteCfdiRelacionados
  {
    public ComprobanteCfdiRelacionados()
    {
        this.CfdiRelacionado = new List<ComprobanteCfdiRelacionadosCfdiRelacionado>();
    }
    
    public List<ComprobanteCfdiRelacionadosCfdiRelacionado> CfdiRelacionado {
        get;
        
        set;
    }
    
    public c_TipoRelacion TipoRelacion {
        get;
        
        set;
    }
    
    /// <summary>
    /// This is a shallow copy, so the clone and the original share the same CfdiRelacionado list.
    /// </summary>
    public virtual ComprobanteCfdiRelacionados Clone()
    {
        return (ComprobanteCfdiRelacionados)this.MemberwiseClone();
    }
  }
}

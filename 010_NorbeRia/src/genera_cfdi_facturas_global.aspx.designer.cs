namespace NorbeRia
{
    public partial class genera_cfdi_facturas_global
    {
        protected global::System.Web.UI.HtmlControls.HtmlForm form1;

        protected global::System.Web.UI.WebControls.Label LRespuesta;

        protected global::System.Web.UI.WebControls.Label Label1;

        protected global::System.Web.UI.WebControls.Label LFacturas;

        protected global::System.Web.UI.WebControls.Label LEnvioResult;

        protected global::System.Web.UI.WebControls.Label Label2;

        protected global::System.Web.UI.WebControls.Label LAvisoF;

        protected global::System.Web.UI.WebControls.Button Button1;

        protected global::System.Web.UI.WebControls.Label LVersion;
    }
}
